Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The docked device (a folder named by BRIVATOR_DEVICE_DIR): its connection state in Data
''' Synchronization, the licence check on its database, and the certificate photo exchange.
''' </summary>
Public Class DeviceTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own device and PC folders under the temp path, and Dispose
    ''' removes them afterwards.
    ''' </summary>
    Private ReadOnly m_strDevice As String = Path.Combine(Path.GetTempPath(), "brivator-device-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_strPC As String = Path.Combine(Path.GetTempPath(), "brivator-pc-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        UseStandIn()
        ' The variable is process-wide, so each instance points it at its own device folder before
        ' startup runs.
        Environment.SetEnvironmentVariable("BRIVATOR_DEVICE_DIR", m_strDevice)
        SettingsTests.RunStartup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each strFolder As String In {m_strDevice, m_strPC}
            ' The check is needed because the first test deletes the device folder itself, and
            ' never creates the PC folder.
            If Directory.Exists(strFolder) Then Directory.Delete(strFolder, True)
        Next
    End Sub

    <Fact>
    Public Sub DataSyncFollowsTheDeviceAndRefusesItsDatabaseWithoutALicence()
        Using frm As New frmDataSync
            ShowForm(frm)
            ' The device folder does not exist yet, so the form shows the waiting text and keeps
            ' Sync disabled.
            WaitFor(Function() frm.lblStatus.Text.StartsWith("Waiting"))
            Assert.Equal("Waiting for device... Try to re-plug in the device...", frm.lblStatus.Text)
            Assert.False(frm.btnSync.Enabled)

            ' Creating My Documents\BrivaTor under the device folder is enough for the form to
            ' report a connected device; WaitFor polls until Sync becomes enabled.
            Directory.CreateDirectory(Path.Combine(m_strDevice, "My Documents", "BrivaTor"))
            WaitFor(Function() frm.btnSync.Enabled)
            Assert.Equal(DeviceConnStatus.Connected, g_DeviceSynchronised)
            Assert.Equal("Device connected....", frm.lblStatus.Text)
            Assert.Equal(Color.Green, frm.lblStatus.ForeColor)

            ' The device's database is there, but the licence that reads it is not valid.
            File.WriteAllText(Path.Combine(m_strDevice, "My Documents", "BrivaTor", "BrivaTor.sdf"), "")
            g_strSQLCEConnectionString = "Data source=\My Documents\BrivaTor\BrivaTor.sdf"
            ' Every message box shown during the click is answered and its text collected. The
            ' first box comes from the connection attempt and names the licence; the last one
            ' reports the failed sync. Sync ends up enabled again.
            Dim lstTexts As List(Of String) = AnswerMessageBoxes(Sub() frm.btnSync.PerformClick())
            Assert.StartsWith("openSqlCeConnection() : ", lstTexts(0))
            Assert.Contains("licence is not valid", lstTexts(0))
            Assert.StartsWith("Error in syncing data. ", lstTexts.Last())
            Assert.True(frm.btnSync.Enabled)

            ' Removing the device folder first gives JustDisconnected, then the waiting text
            ' returns.
            Directory.Delete(m_strDevice, True)
            WaitFor(Function() g_DeviceSynchronised = DeviceConnStatus.JustDisconnected)
            Assert.Equal(DeviceConnStatus.JustDisconnected, g_DeviceSynchronised)
            ' After the refusal the form still follows the device.
            WaitFor(Function() frm.lblStatus.Text.StartsWith("Waiting"))
            Assert.Equal("Waiting for device... Try to re-plug in the device...", frm.lblStatus.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PhotosGoEachWayWhenNewOrNewer()
        ' The two stamps are a day apart, so each newer-or-older comparison has a clear answer.
        Dim dtOld As Date = Now.AddDays(-2)
        Dim dtNew As Date = Now.AddDays(-1)
        Dim strDeviceCerts As String = Path.Combine(m_strDevice, "Certs")
        WriteFile(Path.Combine(m_strPC, "Shackle", "2T", "new.jpg"), "pc new", dtNew)
        ' newer.jpg is newer on the PC, while older.jpg is newer on the device. Each file should
        ' therefore end up holding the newer side's text in both places.
        WriteFile(Path.Combine(m_strPC, "newer.jpg"), "pc newer", dtNew)
        WriteFile(Path.Combine(m_strPC, "older.jpg"), "pc older", dtOld)
        WriteFile(Path.Combine(strDeviceCerts, "newer.jpg"), "device older", dtOld)
        WriteFile(Path.Combine(strDeviceCerts, "older.jpg"), "device newer", dtNew)
        WriteFile(Path.Combine(strDeviceCerts, "Chain", "1T", "taken.jpg"), "device photo", dtNew)
        WriteFile(Path.Combine(strDeviceCerts, ".Hidden", "kept.jpg"), "hidden folder photo", dtNew)

        ' As bgWorker_DoWork calls them: to the device first, then back to the PC.
        SyncFileFolderToMobile(New DirectoryInfo(m_strPC), "\Certs")
        Assert.Equal("pc new", File.ReadAllText(Path.Combine(strDeviceCerts, "Shackle", "2T", "new.jpg")))
        Assert.Equal("pc newer", File.ReadAllText(Path.Combine(strDeviceCerts, "newer.jpg")))
        Assert.Equal("device newer", File.ReadAllText(Path.Combine(strDeviceCerts, "older.jpg")))

        ' On the way back, the device-only files in Chain and .Hidden are copied, and older.jpg
        ' replaces the PC's older copy. newer.jpg already matches after the first pass.
        SyncFileFolderToPC("\Certs", New DirectoryInfo(m_strPC))
        Assert.Equal("device photo", File.ReadAllText(Path.Combine(m_strPC, "Chain", "1T", "taken.jpg")))
        ' A folder that carries another flag beside the folder flag is a folder all the same.
        Assert.Equal("hidden folder photo", File.ReadAllText(Path.Combine(m_strPC, ".Hidden", "kept.jpg")))
        Assert.Equal("device newer", File.ReadAllText(Path.Combine(m_strPC, "older.jpg")))
        Assert.Equal("pc newer", File.ReadAllText(Path.Combine(m_strPC, "newer.jpg")))
    End Sub

    ''' <summary>
    ''' The write time is set after writing, since writing the text would otherwise stamp the
    ''' current time on the file.
    ''' </summary>
    Private Shared Sub WriteFile(ByVal strFile As String, ByVal strText As String, ByVal dtWritten As Date)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        File.WriteAllText(strFile, strText)
        File.SetLastWriteTime(strFile, dtWritten)
    End Sub

End Class
