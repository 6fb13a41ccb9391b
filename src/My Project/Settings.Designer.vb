Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property autoLoad() As Boolean
            Get
                Return CType(Me("autoLoad"), Boolean)
            End Get
            Set(value As Boolean)
                Me("autoLoad") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property useShellExtensions() As Boolean
            Get
                Return CType(Me("useShellExtensions"), Boolean)
            End Get
            Set(value As Boolean)
                Me("useShellExtensions") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.quickPGE.My.MySettings
            Get
                Return Global.quickPGE.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
