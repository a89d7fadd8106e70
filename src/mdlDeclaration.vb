' Holds the program-wide state that the general methods share: the device connection status, the
' single RAPI link to the docked device, and the connection strings and device and certificate
' paths they read.
Imports OpenNETCF.Desktop.Communication

Module mdlDeclaration
    Public Enum DeviceConnStatus
        ProgramStart = 0
        JustDisconnected = 1
        Disconnected = 2
        NewConnection = 3
        Connected = 4
    End Enum
    
    Public g_DeviceSynchronised As DeviceConnStatus = DeviceConnStatus.ProgramStart
    ''' <summary>
    ''' The program's one connection to the docked device.
    ''' </summary>
    Public g_Rapi As New RAPI
    Public Const g_strAppSettingFileName As String = "AppSettings.xml"
    Public g_strConnectionString As String
    Public g_strSQLCEConnectionString As String
    Public g_strMobileCEDatabaseFilePath As String
    Public g_strMobileCEDatabaseBKFilePath As String
    Public g_strCertDirectory As String
    Public g_strCertMobileDirectory As String
    ''' <summary>
    ''' Read from the SyncScopeName key of the application configuration when the module is first
    ''' used, and Nothing if that key is absent.
    ''' </summary>
    Public g_strSyncScope As String = System.Configuration.ConfigurationManager.AppSettings("SyncScopeName")
    Public Const g_AdminPassword As String = "ADMIN_PASSWORD_PLACEHOLDER"
End Module
