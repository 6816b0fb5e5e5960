''' <summary>
''' Holds a point set and its triangulation, built by an external triangle.exe that reads and writes
''' text files in the folder _path. Points live in p_list and triangles in t_list as index triples
''' into p_list, so the two lists must stay in step. A run loads points with Load_XYZ_File, writes
''' terrain.node with Write_Node_File, runs the program and reads terrain.1.ele into t_list.
''' Delaunay_Triangulation does the last three steps, while Delaunay_Triangulation_Poly_File expects
''' its input file to be present already. Triangles can be read by index or by extent, or exported
''' as ASCII PLY.
''' </summary>
Public Structure Super_Grid_Triangle
    Public p1 As PointZ
    Public p2 As PointZ
    Public p3 As PointZ

    Public Sub New(ByVal _p1 As PointZ, _
     ByVal _p2 As PointZ, _
     ByVal _p3 As PointZ)
        p1 = _p1
        p2 = _p2
        p3 = _p3
    End Sub
End Structure

''' <summary>
''' Copies taken from p_list are values, so changing one leaves the list unchanged.
''' </summary>
Public Structure PointZ
    Public x As Double
    Public y As Double
    Public z As Double

    Public Sub New(ByVal _x As Double, _
    ByVal _y As Double, _
    ByVal _z As Double) 'Punktwert, z.B Höhe, Intensität, usw
        x = _x
        y = _y
        z = _z
    End Sub
End Structure

Public Class Triangulation

    Public p_list As New List(Of PointZ)
    ''' <summary>
    ''' Each entry holds zero-based indices into p_list, as read_ele_file stores them and
    ''' Export_to_PLY writes them.
    ''' </summary>
    Public t_list As New List(Of Triangle)

    Public Structure Triangle
        Public p1 As Integer
        Public p2 As Integer
        Public p3 As Integer


        Public Sub New(ByVal _p1 As Integer, _
          ByVal _p2 As Integer, _
          ByVal _p3 As Integer)
            p1 = _p1
            p2 = _p2
            p3 = _p3
        End Sub
    End Structure

    ''' <summary>
    ''' Writes a header with the vertex and face counts, then each point rounded to two decimals
    ''' with a point as decimal mark, then each triangle as 3 followed by its p_list indices. Any
    ''' exception returns False.
    ''' </summary>
    Public Function Export_to_PLY(ByVal Path As String) As Boolean
        Try
            Dim _counter As Integer = 0
            Dim writer As New IO.StreamWriter(Path)

            'Write Header 
            writer.WriteLine("ply")
            writer.WriteLine("format ascii 1.0")
            writer.WriteLine("element vertex " & p_list.Count)
            writer.WriteLine("property float32 x")
            writer.WriteLine("property float32 y")
            writer.WriteLine("property float32 z")

            writer.WriteLine("element face " & t_list.Count)
            writer.WriteLine("property list uint8 int32 vertex_indices")

            writer.WriteLine("end_header")

            'Write Vertices
            For Each p As PointZ In p_list
                writer.WriteLine(Math.Round(p.x, 2).ToString(Globalization.CultureInfo.InvariantCulture) & " " & Math.Round(p.y, 2).ToString(Globalization.CultureInfo.InvariantCulture) & " " & Math.Round(p.z, 2).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            'Write Triangles
            For Each t As Triangle In t_list
                writer.WriteLine("3 " & t.p1 & " " & t.p2 & " " & t.p3)
            Next

            writer.Close()
            writer.Dispose()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps triangles with at least one corner in Extent; RectangleF.Contains includes the lower X
    ''' and Y edges but not the upper ones. A bad index ends the scan and returns what was found so
    ''' far.
    ''' </summary>
    Public ReadOnly Property Triangels_in_extent(ByVal Extent As Drawing.RectangleF) As List(Of Triangle)
        Get
            Dim l As New List(Of Triangle)
            Try
                For Each t As Triangle In t_list
                    If Extent.Contains(p_list(t.p1).x, p_list(t.p1).y) Then
                        l.Add(t)
                    ElseIf Extent.Contains(p_list(t.p2).x, p_list(t.p2).y) Then
                        l.Add(t)
                    ElseIf Extent.Contains(p_list(t.p3).x, p_list(t.p3).y) Then
                        l.Add(t)
                    End If
                Next
            Catch ex As Exception

            End Try
            Return l
        End Get
    End Property

    Private _path As String
    ''' <summary>
    ''' No backslash is added here, unlike the Path setter, and file names are appended to Pfad
    ''' directly: "C:\work" gives "C:\workterrain.node".
    ''' </summary>
    Public Sub New(ByVal Pfad As String)
        _path = Pfad
    End Sub

    ''' <summary>
    ''' Appends a backslash when it is missing, so that file names can be joined directly.
    ''' </summary>
    Public Property Path As String
        Set(ByVal value As String)
            _path = value
            If Not _path.EndsWith("\") Then
                _path &= "\"
            End If
        End Set
        Get
            Return _path
        End Get
    End Property

    ''' <summary>
    ''' Delaunay triangulation of the points in p_list
    ''' </summary>
    Friend Sub Delaunay_Triangulation()
        If Not My.Computer.FileSystem.DirectoryExists(_path) Then
            My.Computer.FileSystem.CreateDirectory(_path)
        End If
        ' Returns quietly, leaving t_list unchanged, when there are fewer than three points or
        ' terrain.node cannot be written.
        If Not Write_Node_File() Then
            Return
        End If


        Dim timeout As Integer = 5000

        Dim sysFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Dim p As New ProcessStartInfo
        ' Runs triangle.exe from the application folder and waits with no time limit; a missing
        ' terrain.1.ele then leaves t_list empty.
        p.FileName = My.Application.Info.DirectoryPath & "\triangle.exe"
        p.Arguments = "-z """ & _path & "terrain.node"""
        Dim x As Process = Process.Start(p)
        x.WaitForExit()
        read_ele_file()

    End Sub
    Public Function Delaunay_Triangulation_Poly_File(ByVal _constrained_delaunay As Boolean) As Boolean
        Try
            If Not My.Computer.FileSystem.DirectoryExists(_path) Then
                My.Computer.FileSystem.CreateDirectory(_path)
            End If

            Dim timeout As Integer = 5000

            Dim p As New ProcessStartInfo
            ' The program is unpacked from the resources into _path on first use.
            If Not IO.File.Exists(_path & "triangle.exe") Then
                My.Computer.FileSystem.WriteAllBytes(_path & "triangle.exe", My.Resources.triangle, False)
            End If
            p.FileName = _path & "triangle.exe"
            p.WindowStyle = ProcessWindowStyle.Hidden

            ' Neither input file is written here, so terrain.poly or terrain.node must already be
            ' in _path.
            If _constrained_delaunay Then
                p.Arguments = "-pczF """ & _path & "terrain.poly"""
            Else
                p.Arguments = "-D """ & _path & "terrain.node"""
            End If
            Dim x As Process = Process.Start(p)
            x.WaitForExit()
            ' False when the program produced no terrain.1.ele.
            If read_ele_file() = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Function Load_XYZ_File(ByVal Path As String) As Boolean
        Dim c As Integer = 0
        Try

            Dim delimitersPattern As Char() = {",", " ", ";"}
            Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(Path)
                Do While Not parser.EndOfData
                    Dim text_line As String = ""
                    text_line = parser.ReadLine()
                    Dim Array() As String = text_line.Split(delimitersPattern, StringSplitOptions.RemoveEmptyEntries)
                    If Array.Length = 3 Then
                        p_list.Add(New PointZ(Convert.ToDouble(Array(0)), Convert.ToDouble(Array(1)), Convert.ToDouble(Array(2))))

                        c += 1
                    End If
                Loop
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' writes file for triangle
    ''' </summary>
    ''' <remarks></remarks>
    Function Write_Node_File() As Boolean
        ' Needs at least three points. The header gives the point count and "2  0  0", and each
        ' line then holds a zero-based number, x, y and z in invariant culture.
        If p_list.Count > 2 Then
            Try
                Dim _counter As Integer = 0
                Dim writer As New IO.StreamWriter(_path & "terrain.node")
                writer.WriteLine(p_list.Count & "  " & "2  0  0")
                For Each p As PointZ In p_list
                    writer.WriteLine(_counter & " " & p.x.ToString(Globalization.CultureInfo.InvariantCulture) & " " & p.y.ToString(Globalization.CultureInfo.InvariantCulture) & " " & p.z.ToString(Globalization.CultureInfo.InvariantCulture))
                    _counter += 1
                Next
                writer.Close()
                writer.Dispose()

                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function

    Function read_ele_file() As Boolean
        ' Clearing first means a missing output file leaves no triangles.
        t_list.Clear()
        Dim delimitersPattern As Char() = {" "}
        If Not My.Computer.FileSystem.FileExists(_path & "terrain.1.ele") Then
            Return False
        End If
        Using sr As System.IO.StreamReader = System.IO.File.OpenText(_path & "terrain.1.ele")
            ' Skips the header line; lines starting with # are treated as comments.
            sr.ReadLine()
            Dim s As [String] = ""
            Dim first As Integer = -1
            Do
                s = sr.ReadLine()
                If Not s Is Nothing Then
                    If s.StartsWith("#") = False Then
                        Dim Array() As String = s.Split(delimitersPattern, StringSplitOptions.RemoveEmptyEntries)
                        ' Field 0 is the triangle number and fields 1 to 3 are its corners,
                        ' shifted down by the number of the first triangle, which uses the same
                        ' base as the vertices. Example with numbering from 1: "5 1 2 3" gives Triangle(0, 1, 2).
                        If first < 0 Then
                            first = Convert.ToInt32(Array(0))
                        End If
                        t_list.Add(New Triangle(Convert.ToInt32(Array(1)) - first, Convert.ToInt32(Array(2)) - first, Convert.ToInt32(Array(3)) - first))
                    End If
                End If
            Loop Until s Is Nothing
            Console.WriteLine("The end of the stream has been reached.")

            Return True
        End Using
    End Function

    ''' <summary>
    ''' Replaces p_list with x and y from fields 1 and 2 of terrain.1.node, read after its header
    ''' line. z is set to 0, so point values from the input are lost.
    ''' </summary>
    Public Function read_node_file() As Boolean
        p_list.Clear()
        Dim delimitersPattern As Char() = {" "}
        Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(_path & "terrain.1.node")
            Dim Array() As String

            parser.ReadLine()
            Do While Not parser.EndOfData
                Dim text_line As String = ""
                text_line = parser.ReadLine()
                If text_line.StartsWith("#") = False Then
                    Array = text_line.Split(delimitersPattern, StringSplitOptions.RemoveEmptyEntries)
                    p_list.Add(New PointZ(Convert.ToDouble(Array(1), Globalization.CultureInfo.InvariantCulture), Convert.ToDouble(Array(2), Globalization.CultureInfo.InvariantCulture), 0))
                End If
            Loop
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Copies the three points of triangle Index; a bad index in either list yields a triangle
    ''' whose points are all zero.
    ''' </summary>
    Public ReadOnly Property GetTriangle(ByVal Index As Integer) As Super_Grid_Triangle
        Get
            Try
                Dim t As New Super_Grid_Triangle(p_list(t_list(Index).p1), p_list(t_list(Index).p2), p_list(t_list(Index).p3))
                Return t
            Catch ex As Exception
                Dim t As New Super_Grid_Triangle()
                Return t
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A bad index yields a triangle with all indices 0.
    ''' </summary>
    Public ReadOnly Property GetTriangle_p_index(ByVal Index As Integer) As Triangle
        Get
            Try
                Dim t As New Triangle(t_list(Index).p1, t_list(Index).p2, t_list(Index).p3)
                Return t
            Catch ex As Exception
                Dim t As New Triangle()
                Return t
            End Try
        End Get
    End Property
End Class
