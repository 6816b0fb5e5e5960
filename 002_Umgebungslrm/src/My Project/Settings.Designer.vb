Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CallUpgrade() As Boolean
            Get
                Return CType(Me("CallUpgrade"),Boolean)
            End Get
            Set
                Me("CallUpgrade") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property CurrAppFolder() As String
            Get
                Return CType(Me("CurrAppFolder"),String)
            End Get
            Set
                Me("CurrAppFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property Sprache() As Integer
            Get
                Return CType(Me("Sprache"),Integer)
            End Get
            Set
                Me("Sprache") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Recently_Used() As String
            Get
                Return CType(Me("Recently_Used"),String)
            End Get
            Set
                Me("Recently_Used") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OpendFile1() As String
            Get
                Return CType(Me("OpendFile1"),String)
            End Get
            Set
                Me("OpendFile1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OpendFile2() As String
            Get
                Return CType(Me("OpendFile2"),String)
            End Get
            Set
                Me("OpendFile2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OpendFile3() As String
            Get
                Return CType(Me("OpendFile3"),String)
            End Get
            Set
                Me("OpendFile3") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property OpendFile4() As String
            Get
                Return CType(Me("OpendFile4"),String)
            End Get
            Set
                Me("OpendFile4") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ToolStandard() As Boolean
            Get
                Return CType(Me("ToolStandard"),Boolean)
            End Get
            Set
                Me("ToolStandard") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ToolView() As Boolean
            Get
                Return CType(Me("ToolView"),Boolean)
            End Get
            Set
                Me("ToolView") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ToolStrip6() As Boolean
            Get
                Return CType(Me("ToolStrip6"),Boolean)
            End Get
            Set
                Me("ToolStrip6") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 25")>  _
        Public Property StatusStrip1() As Global.System.Drawing.Point
            Get
                Return CType(Me("StatusStrip1"),Global.System.Drawing.Point)
            End Get
            Set
                Me("StatusStrip1") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Options_Map_Scrollbars() As Boolean
            Get
                Return CType(Me("Options_Map_Scrollbars"),Boolean)
            End Get
            Set
                Me("Options_Map_Scrollbars") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Options_MAP_Fast_Digitizing() As Boolean
            Get
                Return CType(Me("Options_MAP_Fast_Digitizing"),Boolean)
            End Get
            Set
                Me("Options_MAP_Fast_Digitizing") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Tabellenformatvorlagen() As String
            Get
                Return CType(Me("Tabellenformatvorlagen"),String)
            End Get
            Set
                Me("Tabellenformatvorlagen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("15")>  _
        Public Property QuickExport_Settings() As Integer
            Get
                Return CType(Me("QuickExport_Settings"),Integer)
            End Get
            Set
                Me("QuickExport_Settings") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property TransponderComPort() As Integer
            Get
                Return CType(Me("TransponderComPort"),Integer)
            End Get
            Set
                Me("TransponderComPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property GPS_Size() As Integer
            Get
                Return CType(Me("GPS_Size"),Integer)
            End Get
            Set
                Me("GPS_Size") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property GPS_Width() As Single
            Get
                Return CType(Me("GPS_Width"),Single)
            End Get
            Set
                Me("GPS_Width") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Arial, 12pt")>  _
        Public Property Set_3D_Label_Font() As Global.System.Drawing.Font
            Get
                Return CType(Me("Set_3D_Label_Font"),Global.System.Drawing.Font)
            End Get
            Set
                Me("Set_3D_Label_Font") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property Set_3D_Label_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Label_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Label_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property Set_3D_Line_Thickness() As Double
            Get
                Return CType(Me("Set_3D_Line_Thickness"),Double)
            End Get
            Set
                Me("Set_3D_Line_Thickness") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property Set_3D_Pq_Radius() As Double
            Get
                Return CType(Me("Set_3D_Pq_Radius"),Double)
            End Get
            Set
                Me("Set_3D_Pq_Radius") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Set_3D_Pq_Sphere() As Boolean
            Get
                Return CType(Me("Set_3D_Pq_Sphere"),Boolean)
            End Get
            Set
                Me("Set_3D_Pq_Sphere") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")>  _
        Public Property Set_3D_Pq_Dach_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Pq_Dach_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Pq_Dach_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Orange")>  _
        Public Property Set_3D_Fq_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Fq_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Fq_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DarkOrange")>  _
        Public Property Set_3D_sFq_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_sFq_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_sFq_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Magenta")>  _
        Public Property Set_3D_Lq_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Lq_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Lq_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")>  _
        Public Property Set_3D_Receiver_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Receiver_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Receiver_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ForestGreen")>  _
        Public Property Set_3D_Foliage_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Foliage_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Foliage_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SaddleBrown")>  _
        Public Property Set_3D_Terrain_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Terrain_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Terrain_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YellowGreen")>  _
        Public Property Set_3D_Ground_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Ground_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Ground_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Khaki")>  _
        Public Property Set_3D_LandUse_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_LandUse_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_LandUse_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SteelBlue")>  _
        Public Property Set_3D_Screen_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Screen_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Screen_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Firebrick")>  _
        Public Property Set_3D_BuildungRoof_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_BuildungRoof_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_BuildungRoof_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LightGray")>  _
        Public Property Set_3D_BuildingWal_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_BuildingWal_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_BuildingWal_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DimGray")>  _
        Public Property Set_3D_BridgeRoof_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_BridgeRoof_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_BridgeRoof_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gray")>  _
        Public Property Set_3D_BridgeWal_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_BridgeWal_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_BridgeWal_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DarkSlateGray")>  _
        Public Property Set_3D_Road_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Road_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Road_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Sienna")>  _
        Public Property Set_3D_Rail_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Rail_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Rail_Color") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SlateGray")>  _
        Public Property Set_3D_Park_Color() As Global.System.Drawing.Color
            Get
                Return CType(Me("Set_3D_Park_Color"),Global.System.Drawing.Color)
            End Get
            Set
                Me("Set_3D_Park_Color") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Umgebungslärm.My.MySettings
            Get
                Return Global.Umgebungslärm.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
