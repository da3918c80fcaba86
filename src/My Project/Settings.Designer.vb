Namespace My
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property adbPath() As String
            Get
                Return CType(Me("adbPath"), String)
            End Get
            Set(ByVal value As String)
                Me("adbPath") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property deviceIP() As String
            Get
                Return CType(Me("deviceIP"), String)
            End Get
            Set(ByVal value As String)
                Me("deviceIP") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property deviceName() As String
            Get
                Return CType(Me("deviceName"), String)
            End Get
            Set(ByVal value As String)
                Me("deviceName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property recentFolders() As String
            Get
                Return CType(Me("recentFolders"), String)
            End Get
            Set(ByVal value As String)
                Me("recentFolders") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property killADB() As Boolean
            Get
                Return CType(Me("killADB"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("killADB") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property autoConnect() As Boolean
            Get
                Return CType(Me("autoConnect"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("autoConnect") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.FastPush.My.MySettings
            Get
                Return Global.FastPush.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
