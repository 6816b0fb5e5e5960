' Derives a six-coefficient affine mapping from pixel to world coordinates out of three
' pixel/world point pairs. It then uses that mapping to write six-line world files next to images
' and to produce an axis-aligned copy of a turned map image. SaosKalibrierung solves the
' coefficients in its constructor through Kalibrierung. MachPGauss, MachXGauss, MachYGauss, the
' instance WriteWorldFile and Georef_Map all read those coefficients, so they only give meaningful
' results after a successful calibration. FileInfo2 wraps IO.FileInfo and supplies every
' world-file name, built from characters 1 and 3 of the image extension plus "w".
Option Strict Off
Option Explicit On
Public Class SaosKalibrierung
    
    ''' <summary>
    ''' Affine coefficients: world X = A1*px + A2*py + A3 and world Y = B1*px + B2*py + B3. When
    ''' Kalibrierung meets collinear pixel points they keep their previous values, which are zero on
    ''' a new instance.
    ''' </summary>
    Private A1 As Double
    Private A2 As Double
    Private A3 As Double
    Private B1 As Double
    Private B2 As Double
    Private B3 As Double
    ''' <summary>
    ''' Calibration pairs: _PKn is the pixel position of the nth reference point and _WKn its world
    ''' position; the shared index links each pair.
    ''' </summary>
    Private _PK1 As Point
    Private _PK2 As Point
    Private _PK3 As Point
    Private _WK1 As PointD
    Private _WK2 As PointD
    Private _WK3 As PointD
    ''' <summary>
    ''' Image size in pixels, used as corner coordinates for the extent search and for the pixel
    ''' sizes in the instance WriteWorldFile.
    ''' </summary>
    Private _ImageH As Integer
    Private _ImageW As Integer
    ''' <summary>
    ''' World extent of the image corners, only ever widened by Kalibrierung. The fields start at
    ''' zero, so the minima never exceed 0 and the maxima never fall below 0.
    ''' </summary>
    Private XExMinG As Double
    Private YExMinG As Double
    Private XExMaxG As Double
    Private YExMaxG As Double
    ''' <summary>
    ''' Image whose world file the instance WriteWorldFile writes; it must be set before that call.
    ''' </summary>
    Public ImagePath As String

    ''' <summary>
    ''' Stores the three point pairs and the image size, then calibrates at once, so a new instance
    ''' is ready for the mapping methods.
    ''' </summary>
    Public Sub New(ByVal PK1 As Point, ByVal PK2 As Point, ByVal PK3 As Point, ByVal WK1 As PointD, ByVal WK2 As PointD, ByVal WK3 As PointD, ByVal ImageH As Integer, ByVal ImageW As Integer)
        _PK1 = PK1
        _PK2 = PK2
        _PK3 = PK3
        _WK1 = WK1
        _WK2 = WK2
        _WK3 = WK3
        _ImageH = ImageH
        _ImageW = ImageW
        Kalibrierung()
    End Sub
    ''' <summary>
    ''' Solves the two 3x3 linear systems px*A1 + py*A2 + A3 = world X (and the same for B with
    ''' world Y) over the three pairs by Cramer's rule. It then widens the stored extent with the
    ''' world positions of the image corners.
    ''' </summary>
    Public Sub Kalibrierung()
        Dim Det As Double
        Dim XW1 As Double
        Dim XW1K As Double
        Dim YW1 As Double
        Dim YW1K As Double
        Dim XW2 As Double
        Dim XW2K As Double
        Dim XW3 As Double
        Dim YW3 As Double
        Dim XDif12 As Double
        Dim YDif12 As Double
        Dim Mass12 As Double
        Dim Mass12K As Double
        Dim ImageH As Integer
        Dim SW1 As Double
        Dim SW2 As Double
        Dim XMinG As Double
        Dim XMaxG As Double
        Dim a As Double
        Dim ImageW As Double
        Dim H1 As Double
        Dim H2 As Double
        Dim H3 As Double
        Dim H4 As Double
        XW1 = _WK1.X
        XW1K = _WK2.X
        XW3 = _WK3.X
        YW1 = _WK1.Y
        YW1K = _WK2.Y
        YW3 = _WK3.Y
        Dim x1 As Integer
        Dim y1 As Integer
        Dim x2 As Integer
        Dim y2 As Integer
        Dim x3 As Integer
        Dim y3 As Integer

        x1 = _PK1.X
        y1 = _PK1.Y
        x2 = _PK2.X
        y2 = _PK2.Y
        x3 = _PK3.X
        y3 = _PK3.Y
        '_____________________________________________________
        'Berechnung der Umrechnungskoeffizienten
        'der affinen Transformation
        Det = x1 * (y2 - y3) - y1 * (x2 - x3) + x2 * y3 - y2 * x3
        ' Det is the determinant of the pixel system, twice the signed area of the pixel triangle.
        ' For example, (0,0), (10,0), (0,10) give Det = 100. Collinear or repeated pixel points
        ' give 0, and the method then returns without touching any coefficient or extent.
        If Det = 0 Then Exit Sub
        ' Each coefficient is a determinant with one column replaced by the world values, divided
        ' by Det. With pixels (0,0), (10,0), (0,10) and world X 500, 520, 500, this gives A1 = 2,
        ' A2 = 0 and A3 = 500.
        A1 = (XW1 * (y2 - y3) - y1 * (XW1K - XW3) + XW1K * y3 - y2 * XW3) / Det
        A2 = (x1 * (XW1K - XW3) - XW1 * (x2 - x3) + x2 * XW3 - XW1K * x3) / Det
        A3 = (x1 * (y2 * XW3 - XW1K * y3) - y1 * (x2 * XW3 - XW1K * x3) + XW1 * (x2 * y3 - y2 * x3)) / Det
        ' B1 to B3 repeat the same pattern with the world Y values.
        B1 = (YW1 * (y2 - y3) - y1 * (YW1K - YW3) + YW1K * y3 - y2 * YW3) / Det
        B2 = (x1 * (YW1K - YW3) - YW1 * (x2 - x3) + x2 * YW3 - YW1K * x3) / Det
        B3 = (x1 * (y2 * YW3 - YW1K * y3) - y1 * (x2 * YW3 - YW1K * x3) + YW1 * (x2 * y3 - y2 * x3)) / Det
        ImageH = _ImageH
        '---Suchen von Extremkoordinaten des Bildinhaltes__________________
        'Punkt1: Bild_enUL
        XW1 = MachXGauss(x1, -y1 + ImageH)
        XW1K = MachYGauss(x1, -y1 + ImageH)
        XW2 = MachXGauss(x2, -y2 + ImageH)
        XW2K = MachYGauss(x2, -y2 + ImageH)
        XDif12 = XW2 - XW1
        YDif12 = XW2K - XW1K
        Mass12 = Math.Sqrt(XDif12 ^ 2 + YDif12 ^ 2)
        'Massstabsfaktor
        XDif12 = x2 - x1
        YDif12 = y2 - y1
        Mass12K = Math.Sqrt(XDif12 ^ 2 + YDif12 ^ 2)
        ' a is the world distance between the first two mapped points divided by their pixel
        ' distance, i.e. world units per pixel along that segment.
        a = Mass12 / Mass12K
        'Punkt2: Bild_enUR
        XMinG = 0.0
        XMaxG = 0.0
        ImageW = _ImageW
        ImageH = _ImageH
        ' H1 is the smaller world X of the left corners (0,0) and (0,ImageH), and H2 the smaller
        ' world Y of (0,0) and (ImageW,0). H3 is the larger world X of the right corners, and H4
        ' the larger world Y of (0,ImageH) and (ImageW,ImageH).
        SW1 = MachXGauss(XMinG, XMaxG)
        SW2 = MachXGauss(XMinG, ImageH)
        If SW1 < SW2 Then
            H1 = SW1
        Else
            H1 = SW2
        End If
        SW1 = MachYGauss(XMinG, XMaxG)
        SW2 = MachYGauss(ImageW, XMaxG)
        If SW1 < SW2 Then
            H2 = SW1
        Else
            H2 = SW2
        End If
        SW1 = MachXGauss(ImageW, XMaxG)
        SW2 = MachXGauss(ImageW, ImageH)
        If SW1 > SW2 Then
            H3 = SW1
        Else
            H3 = SW2
        End If
        SW1 = MachYGauss(XMinG, ImageH)
        SW2 = MachYGauss(ImageW, ImageH)
        If SW1 > SW2 Then
            H4 = SW1
        Else
            H4 = SW2
        End If
        ' Each bound only moves outward, so calibrating again never shrinks the stored extent.
        If H1 < XExMinG Then XExMinG = H1
        If H2 < YExMinG Then YExMinG = H2
        If H3 > XExMaxG Then XExMaxG = H3
        If H4 > YExMaxG Then YExMaxG = H4
    End Sub

    ''' <summary>
    ''' Applies both affine rows to a pixel point and returns the world point; any exception yields
    ''' (0,0).
    ''' </summary>
    Public Function MachPGauss(ByVal PPoint As Point) As PointD
        Try
            Dim PObj As PointD
            PObj.X = A1 * PPoint.X + A2 * PPoint.Y + A3
            PObj.Y = B1 * PPoint.X + B2 * PPoint.Y + B3
            Return PObj
        Catch ex As Exception
            Return New PointD(0, 0)
        End Try

    End Function

    ''' <summary>
    ''' World X for a pixel position. Double arguments from callers are rounded to Integer by the
    ''' implicit conversion, so sub-pixel positions are lost.
    ''' </summary>
    Public Function MachXGauss(ByVal XKd As Integer, ByVal YKd As Integer) As Double

        Dim XW As Double
        XW = A1 * XKd + A2 * YKd + A3
        MachXGauss = XW
    End Function

    ''' <summary>
    ''' World Y counterpart of MachXGauss, using B1 to B3.
    ''' </summary>
    Public Function MachYGauss(ByVal XKd As Integer, ByVal YKd As Integer) As Double

        Dim YW As Double
        YW = B1 * XKd + B2 * YKd + B3
        MachYGauss = YW
    End Function

    ''' <summary>
    ''' Writes a world file for ImagePath from the world extent of only the two corners (0,0) and
    ''' (_ImageW,_ImageH). The six lines are pixel width, two zero rotation terms, negative pixel
    ''' height, then the world X and Y of the first pixel's centre. For example, X from 1000 to 1500
    ''' over 500 pixels gives a pixel width of 1 and a fifth line of 1000.5.
    ''' </summary>
    Public Sub WriteWorldFile()
        Dim XMinG As Double
        Dim XMaxG As Double
        Dim YMinG As Double
        Dim YMaxG As Double
        Dim pixsize_x As Double
        Dim pixsize_y As Double

        'Create Geo-Spatial Referencing (Georef) Data File

        XMaxG = Math.Max(MachXGauss(_ImageW, _ImageH), MachXGauss(0, 0))
        YMaxG = Math.Max(MachYGauss(_ImageW, _ImageH), MachYGauss(0, 0))
        XMinG = Math.Min(MachXGauss(_ImageW, _ImageH), MachXGauss(0, 0))
        YMinG = Math.Min(MachYGauss(_ImageW, _ImageH), MachYGauss(0, 0))
        pixsize_x = (XMaxG - XMinG) / _ImageW
        pixsize_y = (YMaxG - YMinG) / _ImageH
        Dim ImagePfad As String = ""
        Dim FI As New FileInfo2(ImagePath)

        ' Extension includes the dot, so characters 1 and 3 turn ".tif" into ".tfw" and ".jpg"
        ' into ".jgw". An extension shorter than four characters throws IndexOutOfRangeException.
        ImagePfad = FI.FullName.Replace(FI.Extension, "." & FI.Extension(1) & FI.Extension(3) & "w")

        ' StreamWriter creates or overwrites the file, and InvariantCulture keeps a dot as the
        ' decimal separator whatever the system locale.
        Dim tfw As New System.IO.StreamWriter(ImagePfad)
        tfw.WriteLine(pixsize_x.ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.WriteLine("0.00")
        tfw.WriteLine("0.00")
        tfw.WriteLine((-pixsize_y).ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.WriteLine((XMinG + pixsize_x / 2).ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.WriteLine((YMaxG - pixsize_y / 2).ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.Close()

    End Sub
    ''' <summary>
    ''' Builds the world-file name the same way as the writers but lowercases the new extension, so
    ''' "Karte.TIF" becomes "Karte.tfw". An empty path or any other failure returns an empty string.
    ''' </summary>
    Public Shared Function GetWorldFileName(ByVal Image_Path As String) As String
        Dim WFExt As String
        Try


            Dim WorldFile As String = ""
            Dim FI As New FileInfo2(Image_Path)
            WFExt = "." & FI.Extension(1) & FI.Extension(3) & "w"
            WorldFile = FI.FullName.Replace(FI.Extension, WFExt.ToLower)
            Return WorldFile
        Catch ex As Exception
            Return ""
        End Try


    End Function
    ''' <summary>
    ''' Query whether a ESRI World File exists or not after the same convention as the GetWorldFileName Function
    ''' </summary>
    ''' <param name="Image_Path">Image File Path</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function WorldFileExists(ByVal Image_Path As String) As Boolean
        ' Unlike GetWorldFileName, the new extension keeps the case of the image extension. A path
        ' that cannot be handled returns False.
        Try
            Dim World_File_Name As String = ""
            Dim FI As New FileInfo2(Image_Path)
            World_File_Name = FI.FullName.Replace(FI.Extension, "." & FI.Extension(1) & FI.Extension(3) & "w")
            Return My.Computer.FileSystem.FileExists(World_File_Name)

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Gives the same six-line output as the instance WriteWorldFile, but from a caller-supplied
    ''' extent and size, so it needs no calibration. No exception is caught here.
    ''' </summary>
    Public Shared Sub WriteWorldFile(ByVal xMax As Double, ByVal yMax As Double, ByVal xMin As Double, ByVal yMin As Double, ByVal ImageW As Integer, ByVal ImageH As Integer, ByVal ImagePath As String)
        Dim pixsize_x As Double = ((xMax - xMin) / ImageW)
        Dim pixsize_y As Double = ((yMax - yMin) / ImageH)


        Dim ImagePfad As String = ""
        Dim fi As New FileInfo2(ImagePath)

        ImagePfad = fi.FullName.Replace(fi.Extension, "." & fi.Extension(1) & fi.Extension(3) & "w")

        Dim tfw As New System.IO.StreamWriter(ImagePfad)
        tfw.WriteLine(pixsize_x.ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.WriteLine("0.00")
        tfw.WriteLine("0.00")
        tfw.WriteLine((-pixsize_y).ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.WriteLine((xMin + pixsize_x / 2).ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.WriteLine((yMax - pixsize_y / 2).ToString(System.Globalization.CultureInfo.InvariantCulture))
        tfw.Close()


    End Sub
    ''' <summary>
    ''' Rotates the image file ImageSource by angle degrees around its centre into a new bitmap
    ''' sized to the rotated bounding box. The four corners are turned with the same matrix to find
    ''' that box, then the source is drawn centred with a rotation about the new bitmap's centre.
    ''' For example, 100x50 at 90 degrees gives a 50x100 bitmap.
    ''' </summary>
    Public Function RotateImage(ByVal Direction As Integer, ByVal angle As Integer, ByVal ImageSource As String, ByVal ImageSize As Size) As Bitmap
        ' Create a matrix object
        Dim mtrx As New System.Drawing.Drawing2D.Matrix()
        mtrx.RotateAt(angle, New Point(ImageSize.Width / 2, ImageSize.Height / 2), System.Drawing.Drawing2D.MatrixOrder.Append)

        Dim minX As Integer, maxX As Integer, minY As Integer, maxY As Integer
        Dim points As Point() = New Point(3) {}
        points(0) = New Point(0, 0)
        points(1) = New Point(0, ImageSize.Height)
        points(2) = New Point(ImageSize.Width, ImageSize.Height)
        points(3) = New Point(ImageSize.Width, 0)
        ' The corners come back as integer Points, so the box size is in whole pixels.
        mtrx.TransformPoints(points)

        minX = points(0).X
        maxX = points(0).X
        minY = points(0).Y
        maxY = points(0).Y
        For Each p As Point In points
            minX = Math.Min(minX, p.X)
            minY = Math.Min(minY, p.Y)
            maxX = Math.Max(maxX, p.X)
            maxY = Math.Max(maxY, p.Y)
        Next

        Dim newW As Integer = maxX - minX
        Dim newH As Integer = maxY - minY

        Dim mtrx2 As New Drawing2D.Matrix()
        Dim newImageSize As Size = CalcSize(ImageSize, angle)

        newImageSize = New Size(newW, newH)
        ' Create the new bitmap and associated graphics object
        Dim bmp As New Bitmap(newImageSize.Width, newImageSize.Height)
        mtrx2.RotateAt(angle, New Point((bmp.Width / 2), (bmp.Height / 2)), System.Drawing.Drawing2D.MatrixOrder.Append)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' Set the rotation point to the center in the matrix
        g.Transform = mtrx2
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        ' Read the file we want to rotate
        Dim fsWorld As System.IO.FileStream = New IO.FileStream(ImageSource, IO.FileMode.Open, IO.FileAccess.Read)
        Using src As Image = Image.FromStream(fsWorld)
            ' Integer division centres the original size in the new bitmap. For 100x50 in 50x100
            ' the rectangle starts at (-25, 25), its centre (25, 50) matches the rotation point,
            ' and the 90 degree turn fills the bitmap.
            g.DrawImage(src, New Rectangle((bmp.Width - ImageSize.Width) \ 2, (bmp.Height - ImageSize.Height) \ 2, ImageSize.Width, ImageSize.Height))
        End Using
        fsWorld.Close()
        g.Dispose()
        g = Nothing


        Return bmp
    End Function
    ''' <summary>
    ''' Maps the four pixel corners of the image at Path into world coordinates and measures how far
    ''' the image is turned against the world axes. For a turn above half a degree it saves a
    ''' rotated copy whose name ends in "_gref" and writes that copy's world file; otherwise it
    ''' writes a world file for the original image only. It returns the path of the image that got
    ''' the world file, or an empty string on any failure.
    ''' </summary>
    Public Function Georef_Map(ByVal Path As String) As String
        Dim B As Bitmap = Nothing
        Try

            Dim ClipRahmen As Point()
            Dim VektX As Single
            Dim VektY As Single
            Dim alpha As Single
            Dim beta As Single
            Dim ImageW As Single
            Dim ImageH As Single
            Dim ImagePath As String

            ' file system object
            Dim lFile As IO.FileInfo
            ' preset file name
            ' GDI+ (New Bitmap, Save) takes the system's separator only; "\" is none under Mono.
            Path = Path.Replace("\", IO.Path.DirectorySeparatorChar)
            ImagePath = Path
            lFile = New System.IO.FileInfo(ImagePath)
            ' For example, plan.png becomes plan_gref.png in the same directory.
            Dim neuerDateiname As String = lFile.DirectoryName & IO.Path.DirectorySeparatorChar & lFile.Name.Replace(lFile.Extension, "") & "_gref" & lFile.Extension

            B = New Bitmap(Path)

            ImageW = B.Width
            ImageH = B.Height
            ClipRahmen = New Point(3) {}
            ' Corner order matters: entries 0, 1 and 2 are the upper-left, upper-right and
            ' lower-left points that DrawImage takes once the array is cut to three entries.
            ClipRahmen(0) = New Point(0, 0)
            ClipRahmen(1) = New Point(ImageW, 0)
            ClipRahmen(2) = New Point(0, ImageH)
            ClipRahmen(3) = New Point(ImageW, ImageH)

            Dim ClipRahmenGK() As PointF = New PointF(3) {}
            ' Each pixel corner is mapped into world coordinates; the world extent of all four
            ' gives the world-file origin and the pixel sizes.
            For i As Integer = 0 To 3
                ClipRahmenGK(i).X = MachXGauss(ClipRahmen(i).X, ClipRahmen(i).Y)
                ClipRahmenGK(i).Y = MachYGauss(ClipRahmen(i).X, ClipRahmen(i).Y)
            Next

            Dim XMinG As Double = ClipRahmenGK(0).X
            Dim YMinG As Double = ClipRahmenGK(0).Y
            Dim XMaxG As Double = ClipRahmenGK(0).X
            Dim YMaxG As Double = ClipRahmenGK(0).Y
            For I As Integer = 1 To 3
                XMinG = Math.Min(XMinG, ClipRahmenGK(I).X)
                YMinG = Math.Min(YMinG, ClipRahmenGK(I).Y)
                XMaxG = Math.Max(XMaxG, ClipRahmenGK(I).X)
                YMaxG = Math.Max(YMaxG, ClipRahmenGK(I).Y)
            Next
            'Winkel des Bildes bestimmern
            'RefPunkt ClipRahmenGK(2)
            'GetAngle123 misst den Winkel am mittleren Punkt
            ' PunktY as Punkt mit Null Winkel ClipRahmenGK(2) + 10f => Y 
            ' PunktOrgImageKoord ClipRahmenGK(0)     
            Dim AngleOrgImageKoord As Double = Rechenkern.Geometrie.GetAngle123(ClipRahmenGK(2).X, ClipRahmenGK(2).Y + 10, ClipRahmenGK(2).X, ClipRahmenGK(2).Y, ClipRahmenGK(0).X, ClipRahmenGK(0).Y)
            ' The angle is measured at the world position of the lower-left corner, between a
            ' point 10 units above it in world Y and the world position of the upper-left corner.
            ' It is therefore the turn of the image's left edge against the world Y axis.
            Dim ImageOrgImageAngle As Single = Rechenkern.Geometrie.Winkel_3_P(AngleOrgImageKoord, 0)
            'HilfsObjekte: ___________________________________________________

            'BildZentrum

            'Bildmittelpunkt 
            Dim XM As Single = ImageW / 2
            Dim YM As Single = ImageH / 2
            Dim i0 As Long = 0
            For i0 = 0 To 3
                ClipRahmen(i0).X -= XM
                ClipRahmen(i0).Y -= YM
            Next
            'sin- und cosinus-Wert bestimmen
            Dim phi As Single = (Single.Parse(ImageOrgImageAngle) * Math.PI) / 180
            Dim SinFi As Single
            Dim CosFi As Single

            SinFi = Math.Sin(phi)
            CosFi = Math.Cos(phi)
            ' Turns each centre-relative corner by phi, with results rounded into the integer
            ' points. A 100x50 image at 90 degrees moves corners 0 to 3 to (-25,50), (-25,-50),
            ' (25,50) and (25,-50).
            For i0 = 0 To 3
                VektX = ClipRahmen(i0).X
                VektY = ClipRahmen(i0).Y
                ClipRahmen(i0).X = VektX * CosFi + VektY * SinFi
                ClipRahmen(i0).Y = (-VektX * SinFi + VektY * CosFi)
            Next

            ' alpha and beta become the smallest turned X and Y. Because the corners are symmetric
            ' about the centre, 2*(-alpha) by 2*(-beta) is the size of the turned bounding box,
            ' 50x100 in the example, and subtracting them moves the box to start at (0,0).
            alpha = ClipRahmen(0).X
            beta = ClipRahmen(0).Y

            For i0 = 1 To 3
                If alpha > ClipRahmen(i0).X Then alpha = ClipRahmen(i0).X
                If beta > ClipRahmen(i0).Y Then beta = ClipRahmen(i0).Y
            Next
            For i0 = 0 To 3
                ClipRahmen(i0).X -= alpha
                ClipRahmen(i0).Y -= beta
            Next

            Dim psx As Double
            Dim psy As Double

            ' Turns within half a degree of zero count as none: no new image is written, and the
            ' pixel sizes come from the original bitmap.
            If Math.Abs(ImageOrgImageAngle) > 0.5 And Math.Abs(ImageOrgImageAngle) < 359.5 Then
                Dim fmt As Drawing.Imaging.PixelFormat = B.PixelFormat
                ' Graphics.FromImage cannot draw on indexed pixel formats, so such images get a
                ' 32-bit ARGB target instead.
                If (fmt And Drawing.Imaging.PixelFormat.Indexed) <> 0 Then fmt = Drawing.Imaging.PixelFormat.Format32bppArgb
                Dim ImageNeu As New Bitmap(CInt(2 * (-alpha)), CInt(2 * (-beta)), fmt)
                Try
                Using g As Graphics = Graphics.FromImage(ImageNeu)
                    ' White fills the parts of the larger bitmap that the turned image does not
                    ' cover.
                    g.Clear(Color.White)
                    ' DrawImage with three points maps the source upper-left, upper-right and
                    ' lower-left corners onto them, and the fourth corner follows as a
                    ' parallelogram.
                    ReDim Preserve ClipRahmen(2)
                    g.DrawImage(B, ClipRahmen)
                End Using
                ' These extensions pick the format. Any other extension is saved in the format
                ' of the source image.
                Dim ext As String = My.Computer.FileSystem.GetFileInfo(neuerDateiname).Extension.ToLower
                If ext = ".jpg" Then
                    ImageNeu.Save(neuerDateiname, Drawing.Imaging.ImageFormat.Jpeg)
                ElseIf ext = ".bmp" Then
                    ImageNeu.Save(neuerDateiname, Drawing.Imaging.ImageFormat.Bmp)
                ElseIf ext = ".gif" Then
                    ImageNeu.Save(neuerDateiname, Drawing.Imaging.ImageFormat.Gif)
                ElseIf ext = ".png" Then
                    ImageNeu.Save(neuerDateiname, Drawing.Imaging.ImageFormat.Png)
                ElseIf ext = ".tiff" OrElse ext = ".tif" Then
                    ImageNeu.Save(neuerDateiname, Drawing.Imaging.ImageFormat.Tiff)
                Else
                    ImageNeu.Save(neuerDateiname, B.RawFormat)
                End If
                Catch
                    ImageNeu.Dispose()
                    Throw
                End Try

                ' Pixel sizes divide the world extent by the rotated bitmap size, since that
                ' bitmap spans the whole axis-aligned extent.
                psx = (XMaxG - XMinG) / ImageNeu.Width
                psy = (YMaxG - YMinG) / ImageNeu.Height
                ImageNeu.Dispose()
            Else
                psx = (XMaxG - XMinG) / B.Width
                psy = (YMaxG - YMinG) / B.Height
            End If


            Dim arrWorld(5) As Double
            arrWorld(0) = psx
            arrWorld(1) = 0
            arrWorld(2) = 0
            arrWorld(3) = -psy
            ' The origin is the world corner XMinG, YMaxG itself, without the half-pixel shift
            ' that the WriteWorldFile methods apply.
            arrWorld(4) = XMinG
            arrWorld(5) = YMaxG


            If Math.Abs(ImageOrgImageAngle) > 0.5 And Math.Abs(ImageOrgImageAngle) < 359.5 Then
                Call CreateWorldFile(neuerDateiname, arrWorld)
                Return neuerDateiname
            Else
                Call CreateWorldFile(Path, arrWorld)
                Return Path
            End If
        Catch ex As Exception
            Return ""
        Finally
            ' B is disposed on every path, including after errors, which releases the bitmap's
            ' hold on the source file.
            If B IsNot Nothing Then B.Dispose()
        End Try

    End Function
    ''' <summary>
    ''' Writes the six coefficients one per line in invariant culture to the world file beside
    ''' imageFilename, replacing any existing file.
    ''' </summary>
    Private Sub CreateWorldFile(ByVal imageFilename As String, ByVal Coeffs() As Double)

        Dim WFExt As String
        ' world files that go with TIFF (.tif) files often have the extension ".tfw", for example
        ' so we can get a worldfile name by keeping the first and third letter of the 
        ' image file extension and adding a "w"
        Dim FI As New FileInfo2(imageFilename)
        WFExt = FI.FullName.Replace(FI.Extension, "." & FI.Extension(1) & FI.Extension(3) & "w")

        Dim sw As System.IO.StreamWriter = System.IO.File.CreateText(WFExt)
        sw.WriteLine(Coeffs(0).ToString(System.Globalization.CultureInfo.InvariantCulture)) 'uc_x
        sw.WriteLine(Coeffs(1).ToString(System.Globalization.CultureInfo.InvariantCulture)) '0 
        sw.WriteLine(Coeffs(2).ToString(System.Globalization.CultureInfo.InvariantCulture)) '0 
        sw.WriteLine(Coeffs(3).ToString(System.Globalization.CultureInfo.InvariantCulture)) 'uc_y
        sw.WriteLine(Coeffs(4).ToString(System.Globalization.CultureInfo.InvariantCulture))
        sw.WriteLine(Coeffs(5).ToString(System.Globalization.CultureInfo.InvariantCulture))
        sw.Close()
    End Sub
    ''' <summary>
    ''' WS is fixed for 0, 90, 180, 270 and 360 degrees, and any other angle uses its sine. A WS of
    ''' 0 returns the original size; otherwise both sides become the diagonal times WS. For example,
    ''' 300x400 at 30 degrees gives 250x250, and at 90 degrees gives 500x500.
    ''' </summary>
    Public Function CalcSize(ByVal OrigSize As System.Drawing.Size, ByVal Ang As Integer) As System.Drawing.Size

        Dim WS As Double
        Dim NewSize As New Drawing.Size


        'Screen Size Calc
        Select Case Ang
            Case 0
                WS = 0
            Case 90
                WS = 1
            Case 180
                WS = 0
            Case 270
                WS = 1
            Case 360
                WS = 0
            Case Else
                WS = Math.Sin(Ang * Math.PI / 180)
        End Select

        Select Case WS
            Case 0
                NewSize = OrigSize
            Case Else
                NewSize.Width = Math.Sqrt(OrigSize.Width ^ 2 + OrigSize.Height ^ 2) * WS
                NewSize.Height = Math.Sqrt(OrigSize.Width ^ 2 + OrigSize.Height ^ 2) * WS


        End Select
        Return NewSize
    End Function

End Class

''' <summary>
''' Wraps IO.FileInfo. An empty or Nothing path leaves _FI unset, and every member then throws
''' NullReferenceException, which GetWorldFileName and WorldFileExists turn into an empty string or
''' False.
''' </summary>
Public Class FileInfo2
    Private _FI As IO.FileInfo
    Public Sub New(ByVal Path As String)
        If Path <> "" Then
            _FI = New IO.FileInfo(Path)
        End If

    End Sub

    Public Sub Delete()
        _FI.Delete()
    End Sub

    Public ReadOnly Property Exists() As Boolean
        Get
            Return _FI.Exists
        End Get

    End Property
    Public ReadOnly Property Name() As String
        Get
            Return _FI.Name

        End Get
    End Property
    Public ReadOnly Property FullName As String
        Get
            Return _FI.FullName
        End Get
    End Property
    Public ReadOnly Property Extension As String
        Get
            Return _FI.Extension
        End Get
    End Property

    Public ReadOnly Property DirectoryName As String
        Get
            Return _FI.DirectoryName
        End Get
    End Property

    Public ReadOnly Property Directory As IO.DirectoryInfo
        Get
            Return _FI.Directory
        End Get
    End Property

    ''' <summary>
    ''' Replace removes every occurrence of the extension text, so "a.tif.tif" gives "a".
    ''' </summary>
    Public ReadOnly Property NameOExtention As String
        Get
            Return _FI.Name.Replace(_FI.Extension, "")

        End Get
    End Property
End Class
