Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property CommonDataFolder() As String
            Get
                Return CType(Me("CommonDataFolder"), String)
            End Get
            Set(value As String)
                Me("CommonDataFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1.0.0.0")>
        Public Property SettingsVersion() As String
            Get
                Return CType(Me("SettingsVersion"), String)
            End Get
            Set(value As String)
                Me("SettingsVersion") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ACSIUserName() As String
            Get
                Return CType(Me("ACSIUserName"), String)
            End Get
            Set(value As String)
                Me("ACSIUserName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ACSIEncryptedPassword() As String
            Get
                Return CType(Me("ACSIEncryptedPassword"), String)
            End Get
            Set(value As String)
                Me("ACSIEncryptedPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property ZALROVIOUserName() As String
            Get
                Return CType(Me("ZALROVIOUserName"), String)
            End Get
            Set(value As String)
                Me("ZALROVIOUserName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:5080/")>
        Public Property MeadowAPIURL() As String
            Get
                Return CType(Me("MeadowAPIURL"), String)
            End Get
            Set(value As String)
                Me("MeadowAPIURL") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:5081/")>
        Public Property MeadowSandboxAPIURL() As String
            Get
                Return CType(Me("MeadowSandboxAPIURL"), String)
            End Get
            Set(value As String)
                Me("MeadowSandboxAPIURL") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Meadow2QBD.My.MySettings
            Get
                Return Global.Meadow2QBD.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
