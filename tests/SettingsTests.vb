Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The settings file that clsSettings saves and loads, and the start-up that copies it into the
''' globals the forms read.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' The GUID makes the folder path unique to this test instance, so no test reads a file written
    ''' by another.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "brivator-settings-" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub SavedSettingsLoadBack()
        Dim strFile As String = Path.Combine(m_strFolder, "AppSettings.xml")
        ' The object initializer sets only two properties; every other property keeps the default
        ' a new clsSettings gives it.
        Dim objSettings As New clsSettings With {.SQLConnectionString = "Data Source=localhost,1; Initial Catalog=T", .CertDirectory = "/tmp/certs"}
        objSettings.SaveSettings(strFile)

        Dim objLoaded As clsSettings = clsSettings.LoadSettings(strFile)

        Assert.Equal("Data Source=localhost,1; Initial Catalog=T", objLoaded.SQLConnectionString)
        Assert.Equal("/tmp/certs", objLoaded.CertDirectory)
        ' A property left unset must come back equal to a fresh instance's default after the save
        ' and load round trip.
        Assert.Equal(New clsSettings().MobileCEDatabaseFilePath, objLoaded.MobileCEDatabaseFilePath)
    End Sub

    <Fact>
    Public Sub MissingOrBrokenFileGivesDefaults()
        Dim objDefaults As New clsSettings
        ' A path with no file must give the defaults instead of throwing.
        Assert.Equal(objDefaults.SQLConnectionString, clsSettings.LoadSettings(Path.Combine(m_strFolder, "none.xml")).SQLConnectionString)

        Dim strBroken As String = Path.Combine(m_strFolder, "broken.xml")
        ' The XML is cut off mid-element, so parsing fails, and LoadSettings is expected to fall
        ' back to the defaults.
        File.WriteAllText(strBroken, "<clsSettings><SQLConnectionString>")
        Assert.Equal(objDefaults.CertDirectory, clsSettings.LoadSettings(strBroken).CertDirectory)
    End Sub

    <Fact>
    Public Sub StartupFillsGlobalsFromSettings()
        Dim strFile As String = Path.Combine(m_strFolder, "AppSettings.xml")
        Dim objSettings As New clsSettings With {.SQLConnectionString = "Data Source=localhost,2", .SQLCEConnectionString = "Data source=\db.sdf",
            .MobileCEDatabaseFilePath = "\db.sdf", .MobileCEDatabaseBKFilePath = "\bk\db.sdf", .CertDirectory = "/tmp/c"}
        objSettings.SaveSettings(strFile)
        ' The global settings are saved here and put back in Finally, so later tests see the
        ' settings they had before.
        Dim objSaved As clsSettings = g_AppSettings
        g_AppSettings = clsSettings.LoadSettings(strFile)
        Try
            RunStartup()

            Assert.Equal("Data Source=localhost,2", g_strConnectionString)
            Assert.Equal("Data source=\db.sdf", g_strSQLCEConnectionString)
            Assert.Equal("\db.sdf", g_strMobileCEDatabaseFilePath)
            Assert.Equal("\bk\db.sdf", g_strMobileCEDatabaseBKFilePath)
            Assert.Equal("/tmp/c", g_strCertDirectory)
        Finally
            g_AppSettings = objSaved
        End Try
    End Sub

    ''' <summary>
    ''' Raises the program's start-up handler as My.Application does when the program starts.
    ''' </summary>
    Friend Shared Sub RunStartup()
        ' A new MyApplication is made just to call its private startup handler; reflection needs
        ' NonPublic and Instance to find it. It is passed the application as sender and Nothing as
        ' the event arguments.
        Dim objApp As New BrivaTor.My.MyApplication
        GetType(BrivaTor.My.MyApplication).GetMethod("MyApplication_Startup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objApp, New Object() {objApp, Nothing})
    End Sub

End Class

''' <summary>
''' The settings dialogs: the password that guards them, the certificate folder and the SQL Server
''' connection string that they save.
''' </summary>
Public Class SettingsDialogTests

    <Fact>
    Public Sub SettingsOpenOnlyWithTheAdminPassword()
        Using frm As New frmAdminPass
            ShowForm(frm)
            frm.txtPassword.Text = "wrong"
            ' A wrong password shows a message and leaves DialogResult short of OK, so the dialog
            ' stays open.
            Assert.Equal({"Wrong password!"}, AnswerMessageBoxes(Sub() frm.btnOK.PerformClick()))
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)

            frm.txtPassword.Text = g_AdminPassword
            frm.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub DialogsSaveTheSettingsForNowAndTheNextStart()
        Dim strConnection As String = System.Configuration.ConfigurationManager.AppSettings("TestSQLConnectionString")
        ' The real settings file's text, or Nothing if it is absent, is kept so Finally can
        ' restore or delete it.
        Dim strKept As String = If(File.Exists(clsSettings.SettingsFile), File.ReadAllText(clsSettings.SettingsFile), Nothing)
        Dim objKept As clsSettings = g_AppSettings
        Try
            g_AppSettings = New clsSettings
            ' Clearing the global lets the test see whether closing with Exit changed it.
            g_strConnectionString = Nothing
            Using frm As New frmDatabaseConnection
                ShowForm(frm)
                frm.txtConnectionString.Text = "Data Source=elsewhere"
                ' Closing with Exit, without Save, must leave the global as it was.
                frm.btnExit.PerformClick()
            End Using
            Assert.Null(g_strConnectionString)

            Using frm As New frmDatabaseConnection
                ShowForm(frm)
                frm.txtConnectionString.Text = strConnection
                frm.btnSave.PerformClick()
            End Using
            Using frm As New frmSettings
                ShowForm(frm)
                frm.txtCertDirectory.Text = "/tmp/brivator-certs"
                frm.btnSave.PerformClick()
            End Using
            ' At once: the data classes reach the server through the new connection string.
            Assert.Equal(strConnection, g_strConnectionString)
            ' A query through the new global would throw if the string could not reach the server.
            clsDBLocation.GetDataTable()

            ' At the next start: the settings file gives the start-up the new values.
            g_strConnectionString = Nothing
            ' Both globals are cleared, so their values must come from the settings file alone.
            g_strCertDirectory = Nothing
            ' With no argument, LoadSettings reads clsSettings.SettingsFile, the same file the
            ' dialogs just saved.
            g_AppSettings = clsSettings.LoadSettings()
            SettingsTests.RunStartup()
            Assert.Equal(strConnection, g_strConnectionString)
            Assert.Equal("/tmp/brivator-certs", g_strCertDirectory)
        Finally
            ' Restoring the file as it was keeps this test from changing the settings used by
            ' later runs.
            If strKept Is Nothing Then File.Delete(clsSettings.SettingsFile) Else File.WriteAllText(clsSettings.SettingsFile, strKept)
            g_AppSettings = objKept
        End Try
    End Sub

End Class
