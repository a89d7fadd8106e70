Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Mono.Data.Sqlite

''' <summary>
''' The data sync: clsSyncHelper sending the server's rows to the device's compact database, and
''' Data Synchronization's worker doing the whole exchange with the docked device.
''' </summary>
Public Class SyncTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds one instance per test and calls Dispose after it, so each test gets a fresh
    ''' folder that is deleted recursively when it finishes.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "brivator-sync-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        UseStandIn()
        Directory.CreateDirectory(m_strFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strFolder, True)
    End Sub

    ''' <summary>
    ''' A compact database as the device starts it: only its Scope table.
    ''' </summary>
    Private Shared Sub MakeDeviceDatabase(ByVal strFile As String)
        ' Parent folders are created first, because the worker test nests the database several
        ' folders deep.
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        ' Opening a connection to a path with no file creates the file, so this makes a new, empty
        ' database.
        Using conn As New SqliteConnection("Data Source=" & strFile)
            conn.Open()
            ' Only Scope exists at first, so the Item, Location and Description tables that are
            ' read later must be created by the sync.
            Using cmd As New SqliteCommand("CREATE TABLE Scope (ScopeID uniqueidentifier, CertDirectory nvarchar(255))", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row; COUNT results come back as Long,
    ''' hence the CLng and 1L values they are compared with.
    ''' </summary>
    Private Shared Function ReadDevice(ByVal strFile As String, ByVal strSql As String) As Object
        Using conn As New SqliteConnection("Data Source=" & strFile)
            conn.Open()
            Using cmd As New SqliteCommand(strSql, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function ServerRows() As Integer
        ' The sum over all three tables is the number of rows a first sync into an empty device
        ' database is expected to upload, and it includes rows left by other tests.
        Return clsDBItem.GetDataTable().Rows.Count + clsDBLocation.GetDataTable().Rows.Count + clsDBDescription.GetDataTable().Rows.Count
    End Function

    <Fact>
    Public Sub ServerRowsReachTheDeviceDatabaseAndOnlyChangesFollow()
        Dim strTag As String = Guid.NewGuid().ToString("N")
        Dim guidLocation As Guid = clsDBLocation.Insert("Sync loc " & strTag, Date.UtcNow)
        ' The description is inserted inline, and its new ID is passed as the item's description
        ' argument.
        Dim guidItem As Guid = clsDBItem.Insert("1", "2", "4", "2T", guidLocation, "C1", "Red", False, False, "JD", "S-" & strTag, "SN", Now, clsDBDescription.Insert("Sync desc " & strTag, Date.UtcNow), "", "", Date.UtcNow)
        Dim strFile As String = Path.Combine(m_strFolder, "device.sdf")
        MakeDeviceDatabase(strFile)

        Dim objHelper As New clsSyncHelper(g_strConnectionString)
        Dim lstServerBatches As New List(Of UInteger)
        Dim lstDeviceBatches As New List(Of UInteger)
        ' Batch numbers are recorded on both sides so their sequences can be compared after the
        ' sync.
        AddHandler objHelper.SQLServerBatchSpooledEvent, Sub(sender, e) lstServerBatches.Add(e.CurrentBatchNumber)
        AddHandler objHelper.CEServerBatchAppliedEvent, Sub(sender, e) lstDeviceBatches.Add(e.CurrentBatchNumber)
        Dim objStats As Microsoft.Synchronization.SyncOperationStatistics = objHelper.SyncData(g_strConnectionString, "Data source=" & strFile)

        Assert.Equal(ServerRows(), objStats.UploadChangesTotal)
        ' Each batch is reported once, by the server as it spools and by the device as it applies.
        Assert.NotEmpty(lstDeviceBatches)
        ' Distinct drops repeats, so these two checks show that both sides reported the same batch
        ' numbers in the same order and that the device reported none twice.
        Assert.Equal(lstDeviceBatches.Distinct(), lstServerBatches)
        Assert.Equal(lstDeviceBatches.Distinct(), lstDeviceBatches)
        Assert.Equal("JD", ReadDevice(strFile, "SELECT ItemInitials FROM Item WHERE ItemBarcode = 'S-" & strTag & "'"))
        Assert.Equal(CLng(clsDBLocation.GetDataTable().Rows.Count), ReadDevice(strFile, "SELECT COUNT(*) FROM Location"))
        Assert.Equal(1L, ReadDevice(strFile, "SELECT COUNT(*) FROM Description WHERE DescriptionDescription = 'Sync desc " & strTag & "'"))

        clsDBItem.Update(guidItem, New SqlParameter("@ItemInitials", "ZZ"))
        ' A new helper against the same device file must upload only the one changed row.
        objStats = New clsSyncHelper(g_strConnectionString).SyncData(g_strConnectionString, "Data source=" & strFile)
        Assert.Equal(1, objStats.UploadChangesTotal)
        Assert.Equal("ZZ", ReadDevice(strFile, "SELECT ItemInitials FROM Item WHERE ItemBarcode = 'S-" & strTag & "'"))
    End Sub

    <Fact>
    Public Sub WorkerSyncsBacksUpAndReplacesTheDeviceDatabaseAndSwapsPhotos()
        ' The state that GetMobilePeerID leaves once the device's Scope row is read.
        Dim strDevice As String = Path.Combine(m_strFolder, "device")
        ' Device paths such as g_strMobileCEDatabaseFilePath are expected to resolve under this
        ' folder, which is why the database and photos below are laid out beneath it.
        Environment.SetEnvironmentVariable("BRIVATOR_DEVICE_DIR", strDevice)
        g_strMobileCEDatabaseFilePath = "\My Documents\BrivaTor\BrivaTor.sdf"
        g_strMobileCEDatabaseBKFilePath = "\My Documents\BrivaTor\Backup\BrivaTor.sdf"
        g_strCertMobileDirectory = "\My Documents\BrivaTor\Certs"
        g_strCertDirectory = Path.Combine(m_strFolder, "certs")
        Dim strDeviceFolder As String = Path.Combine(strDevice, "My Documents", "BrivaTor")
        ' The database is placed where g_strMobileCEDatabaseFilePath points, under the device
        ' folder.
        MakeDeviceDatabase(Path.Combine(strDeviceFolder, "BrivaTor.sdf"))
        Directory.CreateDirectory(Path.Combine(g_strCertDirectory, "Hook"))
        ' The PC photo sits in a "Hook" subfolder, and the device photo sits at the root of the
        ' device's Certs folder.
        File.WriteAllText(Path.Combine(g_strCertDirectory, "Hook", "pc.jpg"), "pc")
        Directory.CreateDirectory(Path.Combine(strDeviceFolder, "Certs"))
        File.WriteAllText(Path.Combine(strDeviceFolder, "Certs", "device.jpg"), "device")

        Using frm As New frmDataSync
            ShowForm(frm)
            ' As btnSync_Click starts it once the device's database was found.
            frm.tmrSync.Enabled = False
            Dim lstTexts As List(Of String) = AnswerMessageBoxes(
                Sub()
                    frm.bgWorker.RunWorkerAsync()
                    ' WaitFor pumps messages so the worker's handlers on the form's thread can
                    ' update the text box; it allows up to 60 seconds.
                    WaitFor(Function() frm.RichTextBox1.Text.Contains("Total Time To Synchronize"), 60)
                End Sub)

            Assert.Empty(lstTexts)
            Assert.Equal("Synchronization Completed!", frm.lblStatus.Text)
            ' The device database started empty, so every server row must be uploaded.
            Assert.Contains("Total Changes Uploaded: " & ServerRows(), frm.RichTextBox1.Text)
        End Using
        ' sqlite_master lists a database's tables. Having no Item table in the backup shows the
        ' backup was taken from the device database before the sync filled it.
        Assert.Equal(0L, ReadDevice(Path.Combine(strDeviceFolder, "Backup", "BrivaTor.sdf"), "SELECT COUNT(*) FROM sqlite_master WHERE name = 'Item'"))
        Assert.Equal(CLng(clsDBItem.GetDataTable().Rows.Count), ReadDevice(Path.Combine(strDeviceFolder, "BrivaTor.sdf"), "SELECT COUNT(*) FROM Item"))
        ' The PC photo reaches the device with its Hook subfolder kept, and the device photo lands
        ' at the root of g_strCertDirectory.
        Assert.Equal("pc", File.ReadAllText(Path.Combine(strDeviceFolder, "Certs", "Hook", "pc.jpg")))
        Assert.Equal("device", File.ReadAllText(Path.Combine(g_strCertDirectory, "device.jpg")))
    End Sub

End Class
