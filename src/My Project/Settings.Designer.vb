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

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property LastIpAddress() As String
            Get
                Return CType(Me("LastIpAddress"), String)
            End Get
            Set(ByVal value As String)
                Me("LastIpAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property LastConnectedByLAN() As Boolean
            Get
                Return CType(Me("LastConnectedByLAN"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LastConnectedByLAN") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.GALREVIO.My.MySettings
            Get
                Return Global.GALREVIO.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
