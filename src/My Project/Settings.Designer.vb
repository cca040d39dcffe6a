Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("0")> _
        Public Property PortName() As Integer
            Get
                Return CType(Me("PortName"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("PortName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property OrgName() As String
            Get
                Return CType(Me("OrgName"), String)
            End Get
            Set(ByVal value As String)
                Me("OrgName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property WHO() As Boolean
            Get
                Return CType(Me("WHO"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("WHO") = value
            End Set
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Daisy.My.MySettings
            Get
                Return Global.Daisy.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
