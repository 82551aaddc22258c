Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property check_internet_teweak() As Boolean
            Get
                Return CType(Me("check_internet_teweak"), Boolean)
            End Get
            Set(value As Boolean)
                Me("check_internet_teweak") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property check_internet_latency() As Boolean
            Get
                Return CType(Me("check_internet_latency"), Boolean)
            End Get
            Set(value As Boolean)
                Me("check_internet_latency") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property check_tcp_optimizer() As Boolean
            Get
                Return CType(Me("check_tcp_optimizer"), Boolean)
            End Get
            Set(value As Boolean)
                Me("check_tcp_optimizer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property check_win_start() As Boolean
            Get
                Return CType(Me("check_win_start"), Boolean)
            End Get
            Set(value As Boolean)
                Me("check_win_start") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.HostsShield.My.MySettings
            Get
                Return Global.HostsShield.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
