Imports Rechenkern

Public Class SuperGridTests

    Private Shared Function Ebene(ByVal x As Double, ByVal y As Double) As Double
        Return 100 + 0.2 * x + 0.1 * y
    End Function

    ' Terrain points every 10 m on a tilted plane, one of them (70, 70) raised 20 m as hill top;
    ' written to terrain.node the way CreateTerrain does, triangulated, saved and opened again.
    <Fact>
    Public Sub Gelaende_erstellen_speichern_oeffnen_und_abfragen()
        Dim Ordner As String = Path.Combine(Path.GetTempPath, "sg_" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Ordner)
        Dim Neu As New Super_Grid
        Neu.Triangulation = New Triangulation(Ordner)
        Dim Zeilen As New List(Of String)
        For x As Integer = 0 To 100 Step 10
            For y As Integer = 0 To 100 Step 10
                Dim z As Double = Ebene(x, y) + If(x = 70 And y = 70, 20, 0)
                Neu.Triangulation.p_list.Add(New PointZ(x, y, z))
                Zeilen.Add(Zeilen.Count + 1 & vbTab & x & vbTab & y & vbTab & z)
            Next
        Next
        Zeilen.Insert(0, Zeilen.Count & "  2 0 0")
        File.WriteAllLines(Ordner & "terrain.node", Zeilen)
        Neu.XMin = 0 : Neu.YMin = 0 : Neu.XMax = 100 : Neu.YMax = 100
        Neu.NODATA_VALUE = -9999
        Assert.True(Neu.Create_SuperGrid4(10, 1, False))
        Neu.Save(Ordner & "Terrain.bin")

        Dim sg As New Super_Grid
        Assert.True(sg.open(Ordner & "Terrain.bin", 1))
        Assert.Equal(Neu.UID, sg.UID)

        Assert.Equal(Ebene(25.3, 17.9), sg.Get_Super_Z(25.3, 17.9), 9)
        ' 2 m from the hill top on the grid line to (80, 70): 80 % of the 20 m.
        Assert.Equal(Ebene(72, 70) + 16, sg.Get_Super_Z(72, 70), 9)
        Dim z2 As Double = sg.Get_Super_Z(72, 71)
        Assert.InRange(z2, Ebene(72, 71) + 1, Ebene(72, 71) + 19)
        Assert.False(sg.Outside_of_Terrain_falag)
        Assert.Equal(-9999, sg.Get_Super_Z(150, 50))
        Assert.True(sg.Outside_of_Terrain_falag)

        ' The crest: edges from the hill top, none on the plane.
        Dim Kanten() As RKern.HindernisK = sg.Create_Barrier_Segments(sg.XMin, sg.YMin, sg.XMax, sg.YMax)
        Assert.NotEmpty(Kanten)
        For Each k As RKern.HindernisK In Kanten
            Assert.Equal(5, k.Art)
            Assert.True((k.x1 = 70 And k.y1 = 70 And k.z1Abs = Ebene(70, 70) + 20) Or (k.x2 = 70 And k.y2 = 70 And k.z2Abs = Ebene(70, 70) + 20))
        Next
        Assert.Empty(sg.Create_Barrier_Segments(0, 0, 40, 40))
        Directory.Delete(Ordner, True)
    End Sub
End Class
