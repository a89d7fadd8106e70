Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Copies the loaded settings into the globals that the forms and data classes read, and
        ''' follows the device's ActiveSync notices in g_DeviceSynchronised.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            g_strConnectionString = g_AppSettings.SQLConnectionString
            g_strSQLCEConnectionString = g_AppSettings.SQLCEConnectionString
            g_strMobileCEDatabaseFilePath = g_AppSettings.MobileCEDatabaseFilePath
            g_strMobileCEDatabaseBKFilePath = g_AppSettings.MobileCEDatabaseBKFilePath
            g_strCertDirectory = g_AppSettings.CertDirectory

            AddHandler g_Rapi.ActiveSync.Active, AddressOf ActiveSync_Active
            AddHandler g_Rapi.ActiveSync.Disconnect, AddressOf ActiveSync_Disconnect
        End Sub

        Private Sub ActiveSync_Active()
            g_DeviceSynchronised = DeviceConnStatus.Connected
        End Sub

        Private Sub ActiveSync_Disconnect()
            g_DeviceSynchronised = DeviceConnStatus.JustDisconnected
        End Sub

    End Class

End Namespace
