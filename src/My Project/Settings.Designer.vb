'-----------------------------------------------------------------------------------------
' 機能   ： 設定 (app.config の applicationSettings)
'-----------------------------------------------------------------------------------------
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        '-----------------------------------------------------------------------------------------
        ' 機能   ： 管理ツールを開く入力（ユーザーID・パスワード・IPアドレス）
        '-----------------------------------------------------------------------------------------
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("admin")>
        Public ReadOnly Property strAdminWord() As String
            Get
                Return CType(Me("strAdminWord"), String)
            End Get
        End Property

    End Class

    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.RemoteConnect.My.MySettings
            Get
                Return Global.RemoteConnect.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
