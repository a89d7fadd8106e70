' Moves data and files between the desktop and the docked device. The SQLCE wrappers open a
' connection to the device database named by g_strSQLCEConnectionString, run one statement through
' the lower-level helpers and close it again, so no connection outlives a call. The helpers show
' errors in message boxes and return zero, Nothing or an empty result instead of throwing. The two
' Insert routines replace a whole device table row by row, FillDeviceDatabase streams a SQL Server
' query into a device table, and the folder sync routines reach the device through g_Rapi.
Imports OpenNETCF.Desktop.Communication
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.WebRequestMethods
Imports System.Windows.Forms
Imports Microsoft.Synchronization
Imports Microsoft.Synchronization.Data
Imports Microsoft.Synchronization.Data.SqlServer
Imports File = System.IO.File
Imports Primeworks.DesktopSqlCe
Imports Infragistics.Documents.Excel

Module mdlGeneralMethods

#Region " SQLCE Explicit Methods "

    Private sqlceconnitem As Object

    ''' <summary>
    ''' Returns the affected row count, so a DELETE that removes 3 rows returns 3, while a statement
    ''' that fails is reported by executeNonQuery and returns 0.
    ''' </summary>
    Public Function SQLCEExecuteNonQuery(ByVal strQuery As String) As Integer
        Dim numberOfRecordsAffected As Integer = 0
        Dim conn As Object = openSqlCeConnection(g_strSQLCEConnectionString)
        numberOfRecordsAffected = executeNonQuery(conn, strQuery)
        closeSqlCeConnection(conn)
        Application.DoEvents()
        System.Threading.Thread.Sleep(1)
        Return numberOfRecordsAffected
    End Function

    ''' <summary>
    ''' returnDataTable shows its own errors and returns an empty table named strTable, so a failed
    ''' query usually yields an empty table. Nothing comes back only when this method's Catch runs,
    ''' and its message ends with the SQL text.
    ''' </summary>
    Public Function SQLCEReturnDataTable(ByVal strSQL As String, ByVal strTable As String) As DataTable
        Dim dt As DataTable = Nothing
        Dim conn As Object
        Try
            conn = openSqlCeConnection(g_strSQLCEConnectionString)
            dt = returnDataTable(conn, strSQL, strTable)
            closeSqlCeConnection(conn)
        Catch ex As Exception
            MessageBox.Show(ex.Message & strSQL, "Exception")
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Whatever strTable holds, the single table in the returned set is named "Table", as
    ''' returnDataset fills it.
    ''' </summary>
    Public Function SQLCEReturnDataSet(ByVal strSQL As String, ByVal strTable As String) As DataSet
        Dim ds As DataSet = Nothing
        Dim conn As Object

        Try
            conn = openSqlCeConnection(g_strSQLCEConnectionString)
            ds = returnDataset(conn, strSQL)
            closeSqlCeConnection(conn)
        Catch ex As Exception
            MessageBox.Show(ex.Message & strSQL, "Exception")
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Opens the licensed connection only when checkDatabaseExists finds the file on the device, so
    ''' otherwise it comes back unopened. Nothing comes back if construction throws. Callers pass
    ''' the result to closeSqlCeConnection when done.
    ''' </summary>
    Public Function openSqlCeConnection(ByVal strConn As String)
        Dim sqlCeConn As SqlCeConnection = Nothing
        Try
            Dim sqlCEDBLic As New Primeworks.DesktopSqlCe.License("Example Licensee", "LICENSE_KEY_PLACEHOLDER")

            sqlCeConn = New SqlCeConnection(strConn)
            sqlCeConn.License = sqlCEDBLic
            
            If checkDatabaseExists(strConn) Then
                sqlCeConn.Open()
            End If
        Catch ex As Exception
            MsgBox("openSqlCeConnection() : " & ex.Message)
        End Try
        Return sqlCeConn
    End Function

    ''' <summary>
    ''' Given Nothing, as after a failed open, the NullReferenceException is caught and shown
    ''' instead of escaping.
    ''' </summary>
    Public Function closeSqlCeConnection(ByRef sqlCeConn As SqlCeConnection)
        Try
            sqlCeConn.Close()
            sqlCeConn.Dispose()
        Catch ex As Exception
            MsgBox("closeSqlCeConnection() : " & ex.Message)
        End Try
        Return sqlCeConn
    End Function

    ''' <summary>
    ''' Loads the schema, then fills a set with every row of tableName under that table name. On
    ''' error the message is shown and the set comes back empty if LoadSchema failed.
    ''' </summary>
    Public Function readTable(ByRef sqlCeConn As SqlCeConnection, ByVal tableName As String) As DataSet
        Dim ds As New DataSet
        Try
            Dim sqlCeDB As SqlCeDatabase = sqlCeConn.SqlCeDatabase
            sqlCeDB.LoadSchema()

            ds = New DataSet

            Dim sqlCeAdapter As New SqlCeDataAdapter("SELECT * FROM " & tableName, sqlCeConn)
            sqlCeAdapter.Fill(ds, tableName)
        Catch ex As Exception
            MsgBox("readTable() : " & ex.Message)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Takes the device path as the text between the first and second '=', so "Data Source=\db.sdf"
    ''' yields "\db.sdf", and asks the device through g_Rapi whether that file exists. A string with
    ''' no '=' makes the index fail, which shows a message and returns False.
    ''' </summary>
    Public Function checkDatabaseExists(ByVal strConn As String) As Boolean
        Dim blnDatabaseExists As Boolean = False
        Dim filePath As String
        Try
            Dim tmpSplit() As String = Split(strConn, "=")
            filePath = tmpSplit(1)
            If (g_Rapi.DeviceFileExists(filePath)) = True Then
                blnDatabaseExists = True
            End If
        Catch ex As Exception
            MsgBox("checkDatabaseExists() : " & ex.Message)
        End Try

        Return blnDatabaseExists

    End Function

    ''' <summary>
    ''' Returns 0 after showing the message when the command throws, so a failure looks like a
    ''' statement that touched no rows.
    ''' </summary>
    Public Function executeNonQuery(ByRef sqlceConn As SqlCeConnection, ByVal strSql As String) As Integer

        Dim sqlceCmd As SqlCeCommand = Nothing
        Dim iAffected As Integer = 0

        Try
            sqlceCmd = New SqlCeCommand
            sqlceCmd.CommandText = strSql
            sqlceCmd.Connection = sqlceConn
            iAffected = sqlceCmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("executeNonQuery() : " & ex.Message)
        End Try

        Return iAffected

    End Function

    Public Function executeScalar(ByRef sqlceConn As SqlCeConnection, ByVal strsql As String)
        Dim ret As Object = Nothing
        Dim command As SqlCeCommand = Nothing

        Try
            command = New SqlCeCommand
            command.CommandText = strsql
            command.Connection = sqlceConn

            ret = command.ExecuteScalar()

        Catch ex As Exception
            MsgBox("executeScalar() : " & ex.Message)
        End Try
        Return ret
    End Function

    Public Function returnDataTable(ByRef sqlCeConn As SqlCeConnection, ByVal strSql As String, ByVal strTableName As String) As DataTable
        Dim dt As DataTable = New DataTable(strTableName)
        Try
            Dim sqlCeDB As SqlCeDatabase = sqlCeConn.SqlCeDatabase
            Dim sqlCeAdapter As New SqlCeDataAdapter(strSql, sqlCeConn)
            sqlCeAdapter.Fill(dt)
        Catch ex As Exception
            MsgBox("readTable() : " & ex.Message)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' The returned set is a fresh unnamed DataSet whose rows go into a table called "Table",
    ''' whatever strSql selects.
    ''' </summary>
    Public Function returnDataset(ByRef sqlCeConn As SqlCeConnection, ByVal strSql As String) As DataSet
        Dim ds As New DataSet("Table")
        Try
            Dim sqlCeDB As SqlCeDatabase = sqlCeConn.SqlCeDatabase
            ds = New DataSet
            Dim sqlCeAdapter As New SqlCeDataAdapter(strSql, sqlCeConn)
            sqlCeAdapter.Fill(ds, "Table")
        Catch ex As Exception
            MsgBox("readTable() : " & ex.Message)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Runs strSQL on SQL Server through g_strConnectionString. The returned set holds one table
    ''' named strTable. Errors reach the caller.
    ''' </summary>
    Public Function ReturnDataset(ByVal strSQL As String, ByVal strTable As String) As DataSet
        Dim ds As New DataSet
        Using sdaAdapter As New SqlDataAdapter(strSQL, g_strConnectionString)
            sdaAdapter.Fill(ds, strTable)
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Copies the rows of strSQLQuery from SQL Server into strDeviceTable as one batch insert.
    ''' Unlike openSqlCeConnection, it opens the device database without first checking that the
    ''' file exists. Each kind of error gets its own message box and is not rethrown.
    ''' </summary>
    Public Sub FillDeviceDatabase(ByVal strSQLConnectionString As String, _
                ByVal strSQLCEConnectionString As String, _
                ByVal strDeviceTable As String, ByVal strSQLQuery As String)
        Dim sqlCEDBLic As Primeworks.DesktopSqlCe.License = New Primeworks.DesktopSqlCe.License("Example Licensee", "LICENSE_KEY_PLACEHOLDER")
        Dim sqlceConn As SqlCeConnection = Nothing
        Dim sqlceDB As SqlCeDatabase = Nothing
        Dim sqlceBatch As SqlCeBatchInsert = Nothing
        Dim sqlConn As SqlConnection = Nothing
        Dim sqlCommand As SqlCommand = Nothing
        Dim sqlReader As SqlDataReader = Nothing
        Try
            sqlceConn = New SqlCeConnection(strSQLCEConnectionString)
            sqlceConn.License = sqlCEDBLic
            sqlceConn.Open()
            sqlceDB = sqlceConn.SqlCeDatabase
            sqlceDB.Open()

            'prepare for batch insert
            sqlceBatch = New SqlCeBatchInsert(sqlceDB)
            sqlceBatch.Open(strDeviceTable)

            'Get data from SQL Database
            sqlConn = New SqlConnection(strSQLConnectionString)
            sqlConn.Open()
            sqlCommand = New SqlCommand(strSQLQuery, sqlConn)
            sqlReader = sqlCommand.ExecuteReader()
            ' Hands the open reader to the batch, which writes its rows into the device table. The
            ' reader stays open until the Finally block closes it.
            sqlceBatch.Execute(sqlReader)

        Catch ex As Primeworks.DesktopSqlCe.SqlCeException
            MessageBox.Show(ex.Message, "SQLCE Exception")
        Catch ex As SqlException
            MessageBox.Show(ex.Message, "SQL Exception")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception")
        Finally
            ' Each object is released only if it was created, so a failure at any earlier step
            ' still cleans up whatever was opened. The device side is released before the SQL
            ' Server side.
            If sqlceBatch IsNot Nothing Then sqlceBatch.Dispose()
            If sqlceDB IsNot Nothing Then sqlceDB.Close()
            If sqlceConn IsNot Nothing Then
                sqlceConn.Close()
                sqlceConn.Dispose()
            End If
            If sqlReader IsNot Nothing Then sqlReader.Close()
            If sqlCommand IsNot Nothing Then sqlCommand.Dispose()
            If sqlConn IsNot Nothing Then
                sqlConn.Close()
                sqlConn.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every row of the device Location table with the rows of the first table, each
    ''' stamped with the current UTC time. SQLCEExecuteNonQuery swallows errors, so a failed INSERT
    ''' is reported but neither stops the loop nor changes the result. False comes back only when
    ''' something else throws, such as reading a row.
    ''' </summary>
    Public Function InsertLocationMobile(ByVal dsDataSet As DataSet) As Boolean
        Try
            Dim strLocationDescription As String = ""
            Dim strLocationID As String = "0"

            Dim conn As Object = Nothing

            Dim strDeleteSQL As String = "Delete from Location"
            SQLCEExecuteNonQuery(strDeleteSQL)

            For Each dr As DataRow In dsDataSet.Tables(0).Rows
                ' CStr throws on a DBNull description, which ends the loop and keeps the rows
                ' already inserted. LocationID goes through ToString, so a null ID becomes an
                ' empty string.
                strLocationDescription = CStr(dr("LocationDescription"))

                strLocationID = dr("LocationID").ToString

                ' Single quotes are doubled, so ID 7 and "O'Hara Yard" give VALUES ('7','O''Hara
                ' Yard', ...). The time is written as text in the current culture's default date
                ' format.
                Dim strSQL As String = "INSERT INTO Location (LocationID, LocationDescription, ModifiedUTCTime) VALUES (" & _
                  "'" & Replace(strLocationID, "'", "''") & "'," & _
                  "'" & Replace(strLocationDescription, "'", "''") & "', " & _
                  "'" & Date.UtcNow.ToString & "'" & _
                  ")"
                SQLCEExecuteNonQuery(strSQL)
                Application.DoEvents()
            Next
        Catch ex As Exception
            MessageBox.Show("Error transferring Location")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Does the same replacement for the Description table, but runs each INSERT on a connection it
    ''' opens and closes per row, pausing 5 ms between rows. A failed row is reported and skipped.
    ''' Any other exception returns False without a message and leaves the earlier rows in place.
    ''' </summary>
    Public Function InsertDescriptionMobile(ByVal dsDataSet As DataSet) As Boolean
        Try
            Dim sqlCeCmd As SqlCeCommand = Nothing
            Dim strDescription As String = ""
            Dim strDescriptionID As String = "0"
            Dim conn As Object = Nothing

            Dim strDeleteSQL As String = "Delete from Description"
            SQLCEExecuteNonQuery(strDeleteSQL)
            For Each dr As DataRow In dsDataSet.Tables(0).Rows
                strDescription = CStr(dr("DescriptionDescription"))
                strDescriptionID = dr("DescriptionID").ToString

                Dim strSQL As String = "INSERT INTO Description (DescriptionID, DescriptionDescription, ModifiedUTCTime) VALUES (" & _
                  "'" & Replace(strDescriptionID, "'", "''") & "'," & _
                  "'" & Replace(strDescription, "'", "''") & "', " & _
                  "'" & Date.UtcNow.ToString & "'" & _
                  ")"
                Try
                    conn = openSqlCeConnection(g_strSQLCEConnectionString)
                    sqlCeCmd = New SqlCeCommand
                    sqlCeCmd.CommandText = strSQL
                    sqlCeCmd.Connection = conn
                    sqlCeCmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("executeNonQuery() : " & ex.Message)
                Finally
                    closeSqlCeConnection(conn)
                End Try
                System.Threading.Thread.Sleep(5)

                Application.DoEvents()
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Names the photo strCertNo followed by the UTC time as MMddyyyyHHmmss, so "C12" becomes C12,
    ''' then fourteen digits, then .jpg. Two calls within the same second give the same path.
    ''' </summary>
    Public Function GetCertFilePath(ByVal strDescription As String, ByVal strWLL As String, ByVal strCertNo As String) As String
        Dim strCertFolder As String = g_strCertDirectory & "\" & GetCertFolderPath(strDescription, strWLL)
        If Directory.Exists(strCertFolder) = False Then
            Directory.CreateDirectory(strCertFolder)
        End If
        Return strCertFolder & "\" & strCertNo & Date.UtcNow.ToString("MMddyyyyHHmmss") & ".jpg"
    End Function

    ''' <summary>
    ''' Returns description\WLL relative to g_strCertDirectory and creates the whole folder chain if
    ''' it is missing. A backslash inside either part adds a further folder level.
    ''' </summary>
    Public Function GetCertFolderPath(ByVal strDescription As String, ByVal strWLL As String) As String
        Dim strCertFolder As String = strDescription & "\" & strWLL
        If Directory.Exists(g_strCertDirectory & "\" & strCertFolder) = False Then
            Directory.CreateDirectory(g_strCertDirectory & "\" & strCertFolder)
        End If

        Return strCertFolder
    End Function

    ''' <summary>
    ''' Pushes a desktop folder tree to the device in one direction. A file is copied when the
    ''' device lacks it or the desktop copy was written later, and subfolders are handled by
    ''' recursion. Device files with no desktop counterpart are left alone.
    ''' </summary>
    Public Sub SyncFileFolderToMobile(ByVal pDirSource As IO.DirectoryInfo, ByVal strDirDestination As String)
        Dim dest As FileList
        'first we need to enumerate the source directory. We want files and subdirectories
        Dim entries As FileSystemInfo() = pDirSource.GetFileSystemInfos

        'now we enumerate the destination directory
        dest = g_Rapi.EnumFiles(strDirDestination & "\*.*")

        'now we create a list of what's there
        Dim list As IDictionary = New Collections.Specialized.HybridDictionary
        ' EnumFiles returning Nothing is treated as an empty or absent folder, and the folder is
        ' created on the device when it is absent.
        If dest Is Nothing Then
            If Not g_Rapi.DeviceFileExists(strDirDestination) Then
                g_Rapi.CreateDeviceDirectory(strDirDestination)
            End If
        Else
            Dim fi As FileInformation
            For Each fi In dest
                list(fi.FileName) = fi
            Next
        End If
        Dim fsi As FileSystemInfo
        Dim bExists As Boolean
        Dim bNewer As Boolean
        For Each fsi In entries
            If TypeOf fsi Is IO.FileInfo Then
                'it's a file, so check to see if it exists and is newer
                bExists = False
                bNewer = False
                ' The HybridDictionary lookup is case-sensitive, so a device name that differs
                ' only in letter case counts as absent and is copied again.
                If list.Contains(fsi.Name) Then
                    bExists = True
                    Dim fi As FileInformation = list(fsi.Name)
                    ' A desktop file written at 10:05 against a device copy from 10:00 is newer
                    ' and overwrites it, while equal or older times skip the copy.
                    If fsi.LastWriteTime > fi.LastWriteTime Then bNewer = True
                    list.Remove(fsi.Name)
                End If

                If bExists AndAlso Not bNewer Then
                    'nothing
                Else
                    'copy it
                    Try
                        ' Copy failures are swallowed so that one bad file does not stop the rest
                        ' of the folder.
                        g_Rapi.CopyFileToDevice(fsi.FullName, strDirDestination & "\" & fsi.Name, True)
                    Catch ex As Exception

                    End Try
                End If
            ElseIf TypeOf fsi Is IO.DirectoryInfo Then

                'it's a folder, so call in to the sync routine
                SyncFileFolderToMobile(fsi, strDirDestination & "\" & fsi.Name)
                list.Remove(fsi.Name)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Pulls a device folder tree to the desktop, mirroring SyncFileFolderToMobile. The local
    ''' folder is created if missing, and a device file is copied when the desktop lacks it or the
    ''' device copy is newer. Device folders are handled by recursion, files that exist only on the
    ''' desktop stay, and copy errors are swallowed.
    ''' </summary>
    Public Sub SyncFileFolderToPC( _
              ByVal strSrcDir As String, _
              ByVal dInfoDest As IO.DirectoryInfo)

        ' Gets the full path of the destination directory
        Dim strDestParent As String = dInfoDest.FullName

        ' If the parent of the hierarchy doesn't exist, then create it
        If Not dInfoDest.Exists Then
            dInfoDest.Create()
        End If

        ' Enumerate the contents of the source directory
        Dim deviceDirs As FileList = g_Rapi.EnumFiles(strSrcDir & "\*.*")

        ' Gets information about the files and directories in
        ' the local directory
        Dim colFsEntries As System.IO.FileSystemInfo() = dInfoDest.GetFileSystemInfos()

        ' Sort the files and directories into a dictionary, for easy
        ' indexing
        Dim list As IDictionary = New Collections.Specialized.HybridDictionary
        For Each fsi As System.IO.FileSystemInfo In colFsEntries
            list(fsi.Name) = fsi
        Next

        ' If the source directory contains any files or directories
        ' then copy these to the destination
        If deviceDirs IsNot Nothing Then
            For Each fi As FileInformation In deviceDirs

                ' The directory bit of each entry's device attributes decides between file and
                ' folder, and a folder costs a second attribute call in the ElseIf.
                If (g_Rapi.GetDeviceFileAttributes(strSrcDir & "\" & fi.FileName) And RAPI.RAPIFileAttributes.FILE_ATTRIBUTE_DIRECTORY) = 0 Then
                    ' If the current file exists and is newer than what is
                    ' already on the PC, then update it
                    Dim bExists As Boolean = False
                    Dim bNewer As Boolean = False
                    If list.Contains(fi.FileName) Then
                        bExists = True
                        Dim fsi As System.IO.FileSystemInfo = DirectCast(list(fi.FileName), IO.FileSystemInfo)
                        If fi.LastWriteTime > fsi.LastWriteTime Then bNewer = True
                        list.Remove(fi.FileName)
                    End If

                    If bExists AndAlso Not bNewer Then
                        'nothing
                    Else
                        ' Copy the file
                        Try
                            ' CopyFileFromDevice takes the desktop target first and the device
                            ' source second, and overwrites any existing desktop file.
                            g_Rapi.CopyFileFromDevice(strDestParent & "\" & fi.FileName, strSrcDir & "\" & fi.FileName, True)

                        Catch ex As Exception
                        End Try
                    End If

                ElseIf (g_Rapi.GetDeviceFileAttributes(strSrcDir & "\" & fi.FileName) And RAPI.RAPIFileAttributes.FILE_ATTRIBUTE_DIRECTORY) <> 0 Then
                    ' Call back into the sync routine to replicate
                    ' the directory

                    SyncFileFolderToPC(strSrcDir & "\" & fi.FileName, New IO.DirectoryInfo(strDestParent & "\" & fi.FileName))
                    list.Remove(fi.FileName)
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens a file, such as a certificate photo, in the program that the desktop gives its type.
    ''' Mono's shell open refuses documents, so under Mono the file goes to the desktop's xdg-open.
    ''' </summary>
    Public Sub OpenWithDesktop(ByVal strFilePath As String)
        If Type.GetType("Mono.Runtime") Is Nothing Then
            System.Diagnostics.Process.Start(strFilePath)
        Else
            ' Backslashes become forward slashes and the quotes keep a path with spaces as one
            ' argument, so C:\Certs\A B\x.jpg is passed as "C:/Certs/A B/x.jpg".
            System.Diagnostics.Process.Start("xdg-open", """" & strFilePath.Replace("\", "/") & """")
        End If
    End Sub

    ''' <summary>
    ''' Any failure, such as a locked file, is ignored, so callers get no sign that the file
    ''' remains.
    ''' </summary>
    Public Sub DeleteFile(ByVal strFilePath As String)

        Try
            If IO.File.Exists(strFilePath) Then
                IO.File.Delete(strFilePath)
            End If
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

#End Region

End Module
