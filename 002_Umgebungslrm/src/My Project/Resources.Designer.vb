Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Umgebungslärm.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Active_off() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Active_off", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Active_on() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Active_on", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AreaSource() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("AreaSource", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Beschreibung_Query() As String
            Get
                Return ResourceManager.GetString("Beschreibung_Query", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Building() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Building", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Building_Points() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Building_Points", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property CalculationArea() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CalculationArea", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Collapse() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Collapse", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Contouring() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Contouring", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property ContourLines() As String
            Get
                Return ResourceManager.GetString("ContourLines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Foliage() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Foliage", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property GroundProperty() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("GroundProperty", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property LANDALIO_Results_Quick_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("LANDALIO_Results_Quick_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property LANDALIO_Results_Template() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("LANDALIO_Results_Template", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property LineSource() As String
            Get
                Return ResourceManager.GetString("LineSource", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Modul() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Modul", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property PointSource() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("PointSource", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property ReceiverPoints() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ReceiverPoints", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Road() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Road", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Screen() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Screen", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Terrain() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Terrain", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property TerrainPoints() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TerrainPoints", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property

        Friend ReadOnly Property Transponder() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Transponder", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VerticalAreaSource() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("VerticalAreaSource", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
