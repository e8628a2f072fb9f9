' The library's settings: the connection string of the reports database.
Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One shared instance serves every reader; Synchronized wraps it so that its settings can
        ''' be read from more than one thread.
        ''' </summary>
        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings()), MySettings)

        <Global.System.Configuration.ApplicationScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("Data Source=informes.db")>
        Public ReadOnly Property ConexionInformes As String
            Get
                ' Gives the configured value when the configuration has one, and otherwise the
                ' default Data Source=informes.db, the same file that Program rebuilds for each
                ' run.
                Return CType(Me("ConexionInformes"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
