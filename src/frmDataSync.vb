' Synchronises a mobile device's SQL CE database and certificate photo folders with the PC, driven
' from a form. A one-second timer watches the shared g_DeviceSynchronised status and g_Rapi, and
' it enables the sync button only while a device is connected. The button reads the device's Scope
' row, then starts bgWorker. The worker copies the device database to a temporary file, merges it
' with SQL Server through clsSyncHelper, backs up the device file and then overwrites it with the
' merged copy, and finally mirrors the photo folders in both directions. The helper's batch events
' and fixed checkpoints in DoWork drive the progress bar, and RunWorkerCompleted turns the button
' and timer back on. Separate per-table routines merge device tracking rows into the PC and refill
' device tables from the PC.
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.Synchronization.Data
Imports Microsoft.Synchronization
Imports System.ComponentModel


Public Class frmDataSync

    ''' <summary>
    ''' Declared WithEvents so the four batch handlers below attach automatically to whichever
    ''' instance is assigned. DoWork assigns a new instance on every run.
    ''' </summary>
    Private WithEvents m_synchHelper As clsSyncHelper

    ''' <summary>
    ''' Has the same signature as SetText, so SetText can pass itself to Invoke when it is called
    ''' from another thread.
    ''' </summary>
    Delegate Sub SetTextCallback(ByVal sender As Object, ByVal strText As String)
    Private m_guidMobilePeerKey As Guid = New Guid

    ''' <summary>
    ''' Holds the statistics returned by the most recent SyncData call. RunWorkerCompleted reads it
    ''' on the UI thread after DoWork has finished.
    ''' </summary>
    Private m_statsSync As Microsoft.Synchronization.SyncOperationStatistics

    ''' <summary>
    ''' The first tick comes after one second. A ProgramStart tick later slows polling to five
    ''' seconds, and nothing in this form sets the interval back.
    ''' </summary>
    Private Sub frmDataSync_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tmrSync.Interval = 1000
        tmrSync.Enabled = True
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub


#Region " Sync "

    ''' <summary>
    ''' Merges device edits into the PC for every ID listed in Item_tracking. If both sides have the
    ''' row and the device's ModifiedUTCTime is strictly later, the PC row is updated from the
    ''' device. If only the device has it, the row is inserted on the PC. In all other cases nothing
    ''' happens. For example, device 10:05 against PC 10:00 updates and counts 1, while equal times
    ''' are skipped. The return value counts updates plus inserts.
    ''' </summary>
    Private Function DownloadItemsFromMobile() As Integer

        Dim intTotalRecords As Integer = 0
        Dim _dataset As DataSet = Nothing
        Dim strSQL As String
        strSQL = "SELECT * from Item_tracking" 'Read the whole table without filtering. For rowChanged Event only

        ' Tracking rows supply only the IDs. The field values always come from the device's Item
        ' table, which is read per ID below.
        _dataset = SQLCEReturnDataSet(strSQL, "Item_tracking")
        For Each _datarow As DataRow In _dataset.Tables(0).Rows

            ' DirectCast needs the column to hold a Guid. A null or any other type throws, which
            ' ends the loop, and rows already handled are not revisited.
            Dim objItemID As Guid = DirectCast(_datarow("ItemID"), Guid)
            Dim objDBItem As DataTable = clsDBItem.GetDataTable(New SqlParameter() {New SqlParameter("@ItemID", objItemID)}) 'Item
            ' The Guid is written into the SQL text as a quoted literal, and only row 0 of the
            ' result is used afterwards.
            Dim dbLocalItem As DataTable = SQLCEReturnDataTable("Select * FROM Item WHERE ItemID='" & objItemID.ToString & "'", "Item")

            If objDBItem.Rows.Count > 0 Then
                If dbLocalItem.Rows.Count > 0 Then
                    Dim dtPCItemLastModifiedDateTime As DateTime = CDate(objDBItem.Rows(0)("ModifiedUTCTime"))
                    Dim dtDeviceItemLastModifiedDateTime As DateTime = CDate(dbLocalItem.Rows(0)("ModifiedUTCTime"))

                    'Only update record when device's record is later than PC's record
                    If dtDeviceItemLastModifiedDateTime > dtPCItemLastModifiedDateTime Then
                        ' CStr and CDate throw on DBNull, so a device row with a null in any of
                        ' these columns stops the whole pass at that item.
                        Dim objItemSize As String = CStr(dbLocalItem.Rows(0)("ItemSize"))
                        Dim objItemLength As String = CStr(dbLocalItem.Rows(0)("ItemLength"))
                        Dim objItemNoOfLegs As String = CStr(dbLocalItem.Rows(0)("ItemNoOfLegs"))
                        Dim objItemWWL As String = CStr(dbLocalItem.Rows(0)("ItemWWL"))
                        Dim objItemLocationID As Guid = DirectCast(dbLocalItem.Rows(0)("ItemLocationID"), Guid)
                        Dim objItemCertificateNo As String = CStr(dbLocalItem.Rows(0)("ItemCertificateNo"))
                        Dim objItemLastTagged As String = CStr(dbLocalItem.Rows(0)("ItemLastTagged"))
                        Dim objItemisRepaired As String = CStr(dbLocalItem.Rows(0)("ItemisRepaired"))
                        Dim objItemisOutOfService As String = CStr(dbLocalItem.Rows(0)("ItemisOutOfService"))
                        Dim objItemInitials As String = CStr(dbLocalItem.Rows(0)("ItemInitials"))
                        Dim objItemBarcode As String = CStr(dbLocalItem.Rows(0)("ItemBarcode"))
                        Dim objItemSerialNo As String = CStr(dbLocalItem.Rows(0)("ItemSerialNo"))
                        Dim objItemLastScanned As String = CStr(dbLocalItem.Rows(0)("ItemLastScanned"))
                        Dim objItemDescriptionID As Guid = DirectCast(dbLocalItem.Rows(0)("ItemDescriptionID"), Guid)
                        Dim objItemNo As String = CStr(dbLocalItem.Rows(0)("ItemNo"))
                        Dim objItemCertFileName As String = CStr(dbLocalItem.Rows(0)("ItemCertFileName"))

                        ' The device's timestamp is passed as the new modified time, so both sides
                        ' end up equal and a repeated pass finds the device no longer newer and
                        ' skips the row.
                        clsDBItem.Update(objItemID, objItemSize, objItemLength, _
                            objItemNoOfLegs, objItemWWL, objItemLocationID, _
                            objItemCertificateNo, objItemLastTagged, objItemisRepaired, _
                            objItemisOutOfService, objItemInitials, objItemBarcode, _
                            objItemSerialNo, objItemLastScanned, objItemDescriptionID, _
                            objItemNo, objItemCertFileName, dtDeviceItemLastModifiedDateTime)

                        intTotalRecords = intTotalRecords + 1
                    Else
                        'Do nothing
                    End If
                Else
                    'Do Nothing
                End If
            Else
                ' The ID is unknown on the PC, so the device row is copied as a new record and
                ' keeps the device's own timestamp.
                If dbLocalItem.Rows.Count > 0 Then

                    Dim objItemSize As String = CStr(dbLocalItem.Rows(0)("ItemSize"))
                    Dim objItemLength As String = CStr(dbLocalItem.Rows(0)("ItemLength"))
                    Dim objItemNoOfLegs As String = CStr(dbLocalItem.Rows(0)("ItemNoOfLegs"))
                    Dim objItemWWL As String = CStr(dbLocalItem.Rows(0)("ItemWWL"))
                    Dim objItemLocationID As Guid = DirectCast(dbLocalItem.Rows(0)("ItemLocationID"), Guid)
                    Dim objItemCertificateNo As String = CStr(dbLocalItem.Rows(0)("ItemCertificateNo"))
                    Dim objItemLastTagged As String = CStr(dbLocalItem.Rows(0)("ItemLastTagged"))
                    Dim objItemisRepaired As String = CStr(dbLocalItem.Rows(0)("ItemisRepaired"))
                    Dim objItemisOutOfService As String = CStr(dbLocalItem.Rows(0)("ItemisOutOfService"))
                    Dim objItemInitials As String = CStr(dbLocalItem.Rows(0)("ItemInitials"))
                    Dim objItemBarcode As String = CStr(dbLocalItem.Rows(0)("ItemBarcode"))
                    Dim objItemSerialNo As String = CStr(dbLocalItem.Rows(0)("ItemSerialNo"))
                    Dim objItemLastScanned As String = CStr(dbLocalItem.Rows(0)("ItemLastScanned"))
                    Dim objItemDescriptionID As Guid = DirectCast(dbLocalItem.Rows(0)("ItemDescriptionID"), Guid)
                    Dim objItemNo As String = CStr(dbLocalItem.Rows(0)("ItemNo"))
                    Dim objItemCertFileName As String = CStr(dbLocalItem.Rows(0)("ItemCertFileName"))
                    Dim dtDeviceItemLastModifiedDateTime As DateTime = CDate(dbLocalItem.Rows(0)("ModifiedUTCTime"))

                    clsDBItem.Insert(objItemID, objItemSize, objItemLength, _
                            objItemNoOfLegs, objItemWWL, objItemLocationID, _
                            objItemCertificateNo, objItemLastTagged, objItemisRepaired, _
                            objItemisOutOfService, objItemInitials, objItemBarcode, _
                            objItemSerialNo, objItemLastScanned, objItemDescriptionID, _
                            objItemNo, objItemCertFileName, dtDeviceItemLastModifiedDateTime)

                    intTotalRecords = intTotalRecords + 1
                End If
            End If
        Next

        Return intTotalRecords

    End Function

    ''' <summary>
    ''' Clears the device's Item_tracking and Item tables, then copies the whole PC Item table to
    ''' the device through FillDeviceDatabase. Clearing tracking drops the IDs that
    ''' DownloadItemsFromMobile reads, so any device edits must be downloaded before this runs.
    ''' </summary>
    Private Function UploadItemsToMobile() As Integer

        Dim intTotalRecords As Integer = 0

        SQLCEExecuteNonQuery("DELETE FROM Item_tracking")
        SQLCEExecuteNonQuery("DELETE FROM Item")

        Dim SQLString As String = "SELECT * FROM Item"
        ' FillDeviceDatabase receives the PC and device connection strings, the target table name
        ' and the query that selects the source rows.
        FillDeviceDatabase(g_strConnectionString, g_strSQLCEConnectionString, "Item", SQLString)

        Return intTotalRecords

    End Function

    ''' <summary>
    ''' Uses the same three-way merge as DownloadItemsFromMobile, but only LocationDescription and
    ''' ModifiedUTCTime are carried across.
    ''' </summary>
    Private Function DownloadLocationsFromMobile() As Integer

        Dim intTotalRecords As Integer = 0
        Dim _dataset As DataSet = Nothing
        Dim strSQL As String
        strSQL = "SELECT * from Location_tracking" 'Read the whole table without filtering. For rowChanged Event only

        _dataset = SQLCEReturnDataSet(strSQL, "Location_tracking")
        For Each _datarow As DataRow In _dataset.Tables(0).Rows

            Dim objLocationID As Guid = DirectCast(_datarow("LocationID"), Guid)
            Dim objDBLocation As DataTable = clsDBLocation.GetDataTable(New SqlParameter() {New SqlParameter("@LocationID", objLocationID)}) 'Location
            Dim dbLocalLocation As DataTable = SQLCEReturnDataTable("Select * FROM Location WHERE LocationID='" & objLocationID.ToString & "'", "Location")

            If objDBLocation.Rows.Count > 0 Then
                If dbLocalLocation.Rows.Count > 0 Then
                    Dim dtPCLocationLastModifiedDateTime As DateTime = CDate(objDBLocation.Rows(0)("ModifiedUTCTime"))
                    Dim dtDeviceLocationLastModifiedDateTime As DateTime = CDate(dbLocalLocation.Rows(0)("ModifiedUTCTime"))

                    'Only update record when device's record is later than PC's record
                    If dtDeviceLocationLastModifiedDateTime > dtPCLocationLastModifiedDateTime Then
                        Dim objLocationDescription As String = CStr(dbLocalLocation.Rows(0)("LocationDescription"))

                        ' Copies the device timestamp to the PC along with the description, so the
                        ' next comparison treats the pair as in step.
                        clsDBLocation.Update(objLocationID, objLocationDescription, dtDeviceLocationLastModifiedDateTime)

                        intTotalRecords = intTotalRecords + 1
                    Else
                        'Do nothing
                    End If
                Else
                    'Do Nothing
                End If
            Else
                If dbLocalLocation.Rows.Count > 0 Then
                    Dim dtDeviceLocationLastModifiedDateTime As DateTime = CDate(dbLocalLocation.Rows(0)("ModifiedUTCTime"))
                    Dim objLocationDescription As String = CStr(dbLocalLocation.Rows(0)("LocationDescription"))

                    ' The location exists only on the device, so it is created on the PC with the
                    ' device's timestamp.
                    clsDBLocation.Insert(objLocationID, objLocationDescription, dtDeviceLocationLastModifiedDateTime)

                    intTotalRecords = intTotalRecords + 1
                End If
            End If
        Next

        Return intTotalRecords

    End Function

    ''' <summary>
    ''' Empties the device's Location_tracking and Location tables, then reloads every PC Location
    ''' row into the device. Unmerged device location edits are lost if DownloadLocationsFromMobile
    ''' has not run first.
    ''' </summary>
    Private Function UploadLocationsToMobile() As Integer

        Dim intTotalRecords As Integer = 0

        SQLCEExecuteNonQuery("DELETE FROM Location_tracking")
        SQLCEExecuteNonQuery("DELETE FROM Location")

        Dim SQLString As String = "SELECT * FROM Location"
        FillDeviceDatabase(g_strConnectionString, g_strSQLCEConnectionString, "Location", SQLString)

        Return intTotalRecords

    End Function

    ''' <summary>
    ''' Uses the same three-way merge for descriptions. A device row that is newer updates the PC, a
    ''' device-only row is inserted, and everything else is left alone.
    ''' </summary>
    Private Function DownloadDescriptionsFromMobile() As Integer

        Dim intTotalRecords As Integer = 0
        Dim _dataset As DataSet = Nothing
        Dim strSQL As String
        strSQL = "SELECT * from Description_tracking" 'Read the whole table without filtering. For rowChanged Event only

        _dataset = SQLCEReturnDataSet(strSQL, "Description_tracking")
        For Each _datarow As DataRow In _dataset.Tables(0).Rows

            Dim objDescriptionID As Guid = DirectCast(_datarow("DescriptionID"), Guid)
            Dim objDBDescription As DataTable = clsDBDescription.GetDataTable(New SqlParameter() {New SqlParameter("@DescriptionID", objDescriptionID)}) 'Description
            Dim dbLocalDescription As DataTable = SQLCEReturnDataTable("Select * FROM Description WHERE DescriptionID='" & objDescriptionID.ToString & "'", "Description")

            If objDBDescription.Rows.Count > 0 Then
                If dbLocalDescription.Rows.Count > 0 Then
                    Dim dtPCDescriptionLastModifiedDateTime As DateTime = CDate(objDBDescription.Rows(0)("ModifiedUTCTime"))
                    Dim dtDeviceDescriptionLastModifiedDateTime As DateTime = CDate(dbLocalDescription.Rows(0)("ModifiedUTCTime"))

                    'Only update record when device's record is later than PC's record
                    If dtDeviceDescriptionLastModifiedDateTime > dtPCDescriptionLastModifiedDateTime Then
                        Dim objDescriptionDescription As String = CStr(dbLocalDescription.Rows(0)("DescriptionDescription"))

                        ' The PC row takes both the device's text and the device's timestamp,
                        ' which keeps later comparisons strict-later only.
                        clsDBDescription.Update(objDescriptionID, objDescriptionDescription, dtDeviceDescriptionLastModifiedDateTime)

                        intTotalRecords = intTotalRecords + 1
                    Else
                        'Do nothing
                    End If
                Else
                    'Do Nothing
                End If
            Else
                If dbLocalDescription.Rows.Count > 0 Then
                    Dim dtDeviceDescriptionLastModifiedDateTime As DateTime = CDate(dbLocalDescription.Rows(0)("ModifiedUTCTime"))
                    Dim objDescriptionDescription As String = CStr(dbLocalDescription.Rows(0)("DescriptionDescription"))

                    ' The description exists only on the device and is inserted on the PC with the
                    ' device's timestamp.
                    clsDBDescription.Insert(objDescriptionID, objDescriptionDescription, dtDeviceDescriptionLastModifiedDateTime)

                    intTotalRecords = intTotalRecords + 1
                End If
            End If
        Next

        Return intTotalRecords

    End Function

    ''' <summary>
    ''' Wipes the device's Description_tracking and Description tables and refills them from the
    ''' PC's Description table, so it must follow DownloadDescriptionsFromMobile to keep device
    ''' changes.
    ''' </summary>
    Private Function UploadDescriptionToMobile() As Integer

        Dim intTotalRecords As Integer = 0

        SQLCEExecuteNonQuery("DELETE FROM Description_tracking")
        SQLCEExecuteNonQuery("DELETE FROM Description")

        Dim SQLString As String = "SELECT * FROM Description"
        FillDeviceDatabase(g_strConnectionString, g_strSQLCEConnectionString, "Description", SQLString)

        Return intTotalRecords

    End Function

    ''' <summary>
    ''' The sync button is enabled only while g_Rapi reports a connection. Otherwise a connect is
    ''' attempted and the next tick checks again.
    ''' </summary>
    Private Sub CheckConnection()
        Try
            If g_Rapi.Connected Then
                lblStatus.Text = "Device connected...."
                lblStatus.ForeColor = Color.Green
                ' tmrSync_Tick disables the timer before calling this method, so both branches
                ' turn it back on. Otherwise polling would stop.
                tmrSync.Enabled = True
                btnSync.Enabled = True
            Else
                btnSync.Enabled = False
                ' The outcome of Connect is not checked here. The next tick reads g_Rapi.Connected
                ' again.
                g_Rapi.Connect()
                tmrSync.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show("Error: CheckConnection " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first Scope row through the SQL CE helper. As a side effect it stores
    ''' CertDirectory in g_strCertMobileDirectory, which DoWork later uses as the device photo
    ''' folder. When the table is empty it returns New Guid, which btnSync_Click treats as a missing
    ''' device database.
    ''' </summary>
    Private Function GetMobilePeerID() As Guid
        Dim _dataset As DataSet
        Dim strSQL As String
        strSQL = "SELECT [ScopeID], [CertDirectory] from Scope"
        _dataset = SQLCEReturnDataSet(strSQL, "Scope")

        If _dataset.Tables(0).Rows.Count > 0 Then
            Dim objScope As Guid = DirectCast(_dataset.Tables(0).Rows(0)("ScopeID"), Guid)
            g_strCertMobileDirectory = CStr(_dataset.Tables(0).Rows(0)("CertDirectory"))
            Return objScope
        Else
            Return New Guid
        End If
    End Function

    Private Sub btnSync_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSync.Click
        ' The timer is stopped first so that no tick can run CheckConnection, which re-enables the
        ' button, while a sync is starting or running.
        Me.tmrSync.Enabled = False

        Try
            If g_Rapi.Connected Then

                Me.RichTextBox1.Text = ""
                lblStatus.ForeColor = Color.Black
                Me.lblStatus.Text = "Syncing data. Please wait..."

                ' Besides checking that the database is present, this call sets the device photo
                ' directory that DoWork needs, so it must come before RunWorkerAsync.
                Dim objPeerID As Guid = GetMobilePeerID()

                ' This matches the value GetMobilePeerID returns when Scope has no rows.
                If objPeerID = New Guid Then
                    MessageBox.Show("Cannot find mobile's database. Please re-launch the application on mobile device to initial database")
                    Me.tmrSync.Enabled = True
                    Exit Sub
                End If

                ' Disabling the button before starting the worker keeps a second click from
                ' calling RunWorkerAsync while the worker is busy, which would raise
                ' InvalidOperationException.
                Me.btnSync.Enabled = False

                ' The button and timer stay off from here until bgWorker_RunWorkerCompleted turns
                ' them back on.
                bgWorker.RunWorkerAsync()

            Else
                MessageBox.Show("You have no device connected")
                Me.tmrSync.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show("Error in syncing data. " & ex.Message)
            Me.btnSync.Enabled = True
            Me.tmrSync.Enabled = True
        End Try
    End Sub

    Private Sub tmrSync_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSync.Tick
        Try
            ' The timer is disabled at entry so a slow tick cannot overlap the next one. Each
            ' branch below turns it back on, the Connected branch through CheckConnection. Any
            ' other status leaves it off until a sync click or a completed run re-enables it.
            Me.tmrSync.Enabled = False

            If g_DeviceSynchronised = DeviceConnStatus.Connected Then

                'Checking here
                CheckConnection()

            ElseIf g_DeviceSynchronised = DeviceConnStatus.JustDisconnected Then

                lblStatus.Text = "Waiting for device... Try to re-plug in the device..."
                lblStatus.ForeColor = Color.Black
                tmrSync.Enabled = True

            ElseIf g_DeviceSynchronised = DeviceConnStatus.ProgramStart Then

                ' From this point the interval stays at 5000 ms for the rest of the form's life.
                tmrSync.Interval = 5000
                lblStatus.Text = "Waiting for device... Try to re-plug in the device..."
                lblStatus.ForeColor = Color.Black
                tmrSync.Enabled = True

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region " Set Form Properties "
    ''' <summary>
    ''' sender is typed as Object, so InvokeRequired and Text are resolved late at run time. When
    ''' called off the UI thread, the method re-enters itself through the synchronous Me.Invoke, so
    ''' the worker waits until the label has been updated.
    ''' </summary>
    Private Sub SetText(ByVal sender As Object, ByVal strText As String)
        If sender.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf SetText)
            Me.Invoke(d, New Object() {sender, strText})
        Else
            sender.Text = strText
        End If
    End Sub
#End Region

#Region "m_synchHelper Events"

    Private Sub m_synchHelper_CEServerBatchAppliedEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchAppliedEventArgs) Handles m_synchHelper.CEServerBatchAppliedEvent
        SetText(lblStatus, "Uploading data to Mobile Device. Please wait...")
        ' VB's "/" produces a Double. For batch 2 of 3, 2 * (100 / 3) is about 66.67, which
        ' Convert.ToInt32 rounds to 67. For batch 4 of 4 the result is 100.
        bgWorker.ReportProgress(Convert.ToInt32(e.CurrentBatchNumber * (100 / e.TotalBatchesToApply)))
    End Sub

    ''' <summary>
    ''' Shows spooling progress for changes collected from the device, using the same percentage
    ''' formula with TotalBatchesSpooled as the divisor.
    ''' </summary>
    Private Sub m_synchHelper_CEServerBatchSpooledEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchSpooledEventArgs) Handles m_synchHelper.CEServerBatchSpooledEvent
        SetText(lblStatus, "Collecting changes in Mobile Device. Please wait...")
        bgWorker.ReportProgress(Convert.ToInt32(e.CurrentBatchNumber * (100 / e.TotalBatchesSpooled)))
    End Sub

    ''' <summary>
    ''' Applied batches are reported in the same way, only with a different status text.
    ''' </summary>
    Private Sub m_synchHelper_SQLServerBatchAppliedEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchAppliedEventArgs) Handles m_synchHelper.SQLServerBatchAppliedEvent
        SetText(lblStatus, "Downloading data from Mobile Device. Please wait...")
        bgWorker.ReportProgress(Convert.ToInt32(e.CurrentBatchNumber * (100 / e.TotalBatchesToApply)))
    End Sub

    Private Sub m_synchHelper_SQLServerBatchSpooledEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchSpooledEventArgs) Handles m_synchHelper.SQLServerBatchSpooledEvent
        SetText(lblStatus, "Collecting changes in PC. Please wait...")
        bgWorker.ReportProgress(Convert.ToInt32(e.CurrentBatchNumber * (100 / e.TotalBatchesSpooled)))
    End Sub

#End Region

#Region "bgWorker Events"

    ''' <summary>
    ''' Works on a copy of the device database, never on the live file. The order is: copy the
    ''' device database to a temp file, merge it with SQL Server, back up the live device file on
    ''' the device, overwrite the live file with the merged copy, delete the temp file, then push
    ''' and pull the photo folders. Because the backup comes before the overwrite, the pre-sync
    ''' device database survives the run.
    ''' </summary>
    Private Sub bgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgWorker.DoWork

        Try
            'Create a temporary file
            Dim strTempFolder As String = Path.GetTempPath
            ' A fresh Guid names the temp file on every run, so files left by earlier runs are
            ' never reused or overwritten.
            Dim strTempDbFileName As String = Path.Combine(strTempFolder, Guid.NewGuid().ToString & ".sdf")
            Dim strTempDbConnectionString As String = "Data source=" & strTempDbFileName

            'Copy mobile's database to local
            SetText(lblStatus, "Initializing database in Mobile Device. Please wait...")
            Application.DoEvents()
            g_Rapi.CopyFileFromDevice(strTempDbFileName, g_strMobileCEDatabaseFilePath, True)

            'SYNC device's and pc's data
            m_synchHelper = New clsSyncHelper(g_strConnectionString)
            ' The merge runs against the temporary copy, so the live device file is unchanged
            ' until CopyFileToDevice below succeeds.
            m_statsSync = m_synchHelper.SyncData(g_strConnectionString, strTempDbConnectionString)

            ' Resets the bar after the batch events, which may have left it anywhere between 0 and
            ' 100.
            bgWorker.ReportProgress(0)

            'Copy mobile's current database to backup folder
            SetText(lblStatus, "Backing up database in Mobile Device. Please wait...")
            Application.DoEvents()
            ' Done on the device itself, before the live file is replaced, so the backup holds the
            ' pre-sync contents.
            g_Rapi.CopyFileOnDevice(g_strMobileCEDatabaseFilePath, g_strMobileCEDatabaseBKFilePath, True)

            bgWorker.ReportProgress(30)

            Application.DoEvents()

            'Refresh device's active database
            SetText(lblStatus, "Refreshing database in Mobile Device. Please wait...")
            Application.DoEvents()
            g_Rapi.CopyFileToDevice(strTempDbFileName, g_strMobileCEDatabaseFilePath, True)
            ' This runs only after the merged file has been copied back, so the temp file is still
            ' available if that copy throws.
            DeleteFile(strTempDbFileName)
            bgWorker.ReportProgress(60)

            Application.DoEvents()

            'Copy Cert's photo to Device first!
            SetText(lblStatus, "Uploading Cert's photos to Mobile Device. Please wait...")
            Application.DoEvents()
            Dim objPCDirectory As New DirectoryInfo(g_strCertDirectory)
            ' The target folder comes from g_strCertMobileDirectory, which GetMobilePeerID filled
            ' in during btnSync_Click.
            SyncFileFolderToMobile(objPCDirectory, g_strCertMobileDirectory)
            bgWorker.ReportProgress(80)

            Application.DoEvents()

            'Copy Cert's photo from Device
            SetText(lblStatus, "Downloading Cert's photos from Mobile Device. Please wait...")
            Application.DoEvents()
            SyncFileFolderToPC(g_strCertMobileDirectory, objPCDirectory)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' Rethrown so that the completion handler gets it in e.Error.
            Throw
        End Try

    End Sub

    Private Sub bgWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgWorker.ProgressChanged
        ' ProgressChanged runs on the UI thread, so the bar can be set directly. The value must
        ' lie within the bar's Minimum and Maximum or the setter throws.
        Me.objProgressBar.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Runs on the UI thread whether DoWork finished or threw. It always re-enables the button and
    ''' restarts polling, and the bar ends at 0.
    ''' </summary>
    Private Sub bgWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgWorker.RunWorkerCompleted

        objProgressBar.Value = 100
        lblStatus.Text = If(e.Error Is Nothing, "Synchronization Completed!", "Synchronization Failed!")
        ' m_statsSync stays Nothing until SyncData has returned in this form's lifetime. A failed
        ' run shows no statistics, as they may be an earlier run's.
        If m_statsSync IsNot Nothing AndAlso e.Error Is Nothing Then
            ' The elapsed time is printed as Hours:Minutes:Seconds:Milliseconds without padding,
            ' and Days are dropped. For example, 1 min 5.25 s prints as 0:1:5:250.
            Dim timeSpanBasedAtEndTime As TimeSpan = m_statsSync.SyncEndTime.Subtract(m_statsSync.SyncStartTime)

            RichTextBox1.AppendText("Start Time: " & m_statsSync.SyncStartTime & vbCrLf)
            RichTextBox1.AppendText("Total Changes Uploaded: " & m_statsSync.UploadChangesTotal & vbCrLf)
            RichTextBox1.AppendText("Total Changes Downloaded: " & m_statsSync.DownloadChangesTotal & vbCrLf)
            RichTextBox1.AppendText("Complete Time: " & m_statsSync.SyncEndTime & vbCrLf)
            RichTextBox1.AppendText(String.Format("Total Time To Synchronize = {0}:{1}:{2}:{3}", timeSpanBasedAtEndTime.Hours, timeSpanBasedAtEndTime.Minutes, timeSpanBasedAtEndTime.Seconds, timeSpanBasedAtEndTime.Milliseconds))
        End If

        objProgressBar.Value = 0
        btnSync.Enabled = True
        Me.tmrSync.Enabled = True

    End Sub

#End Region

End Class
