Namespace My

    ''' <summary>
    ''' Settings of the kernel: the licence (user scope, saved with Save) and the address of the
    ''' licence web service, which points at this machine.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Lizenz() As String
            Get
                Return CType(Me("Lizenz"), String)
            End Get
            Set(ByVal value As String)
                Me("Lizenz") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/DBACCESS2/Service2.asmx")>
        Public ReadOnly Property Rechenkern1_DBACCESS2_Service2() As String
            Get
                Return CType(Me("Rechenkern1_DBACCESS2_Service2"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Rechenkern.My.MySettings
            Get
                Return Global.Rechenkern.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
