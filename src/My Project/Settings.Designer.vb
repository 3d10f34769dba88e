Namespace My
    ''' <summary>
    ''' Ping timeouts in milliseconds for Form1's four rounds; values in App.config.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1000")>
        Public ReadOnly Property timeout1() As Integer
            Get
                Return CType(Me("timeout1"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("2000")>
        Public ReadOnly Property timeout2() As Integer
            Get
                Return CType(Me("timeout2"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("3000")>
        Public ReadOnly Property timeout3() As Integer
            Get
                Return CType(Me("timeout3"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("4000")>
        Public ReadOnly Property timeout4() As Integer
            Get
                Return CType(Me("timeout4"), Integer)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.getContentDownload.My.MySettings
            Get
                Return Global.getContentDownload.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
