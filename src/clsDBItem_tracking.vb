' Provides shared data-access routines for the Item_tracking table and its three columns ItemID,
' PeerKey and ModifiedUTCTime: inserting, updating, reading and deleting rows. Each operation is
' offered in three forms. One opens and closes its own connection from g_strConnectionString, one
' runs on a connection the caller passes in, and one also enlists the caller's SqlTransaction.
' Updates load the row into a DataTable, change it in memory and write it back through a
' SqlCommandBuilder, while reads hand back a DataRow, DataTable or DataSet. Every method catches
' any exception and rethrows it as an ApplicationException that names the method and keeps the
' original as InnerException.
Imports System.Data.SqlClient

''' <summary>
''' Holds only Shared members and no fields, so nothing survives between calls except what is in the
''' database. Each call builds its own command and, in the self-connecting overloads, its own
''' connection, so calls do not depend on one another's order.
''' </summary>
Friend NotInheritable Class clsDBItem_tracking
#Region "Insertion Code"
    ''' <summary>
    ''' Inserts a new row in the Item_tracking table.
    ''' </summary>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Function Insert(ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?) As Guid
        ' The ItemID is created on the client before any SQL runs, so the caller learns the new
        ' key from the return value without reading the row back. If the INSERT fails, the
        ' generated value is simply dropped and the wrapped exception is raised instead.
        Try
            ' All three values travel as typed parameters rather than as text inside the
            ' statement. SqlClient binds them by name, so the placeholders here must keep exactly
            ' the names used in the Parameters.Add calls below.
            Dim strSQL As String = "INSERT INTO [Item_tracking] ([ItemID], [PeerKey], [ModifiedUTCTime]) VALUES (@ItemID, @PeerKey, @ModifiedUTCTime)"
            ' A new random value on every call, so two calls with identical arguments create two
            ' separate rows with different ItemIDs.
            Dim guidItemID As Guid = Guid.NewGuid()

            ' The connection belongs to this call alone: it is opened here, and the Using block
            ' disposes it on every path, including when ExecuteNonQuery throws.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The type is set explicitly rather than inferred, so the value is sent as
                    ' uniqueidentifier.
                    scCommand.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                    ' A Guid? without a value has to become DBNull.Value. SqlClient treats a
                    ' parameter whose Value is Nothing as not supplied, and the statement then
                    ' fails with a missing-parameter error, whereas DBNull.Value stores SQL NULL.
                    If Not guidPeerKey.HasValue Then
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        ' With HasValue true, the assignment boxes the underlying Guid, so the
                        ' column receives the plain value.
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                    End If
                    ' SqlDbType.DateTime only holds dates from 1753-01-01 to 9999-12-31 and rounds
                    ' to steps of about 3.33 ms. A value outside that range, such as
                    ' DateTime.MinValue, fails when the command executes and reaches the Catch
                    ' below. The value is stored as given: nothing here converts it to UTC, and
                    ' DateTime.Kind is not kept.
                    If Not dtModifiedUTCTime.HasValue Then
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' The affected-row count returned here is ignored. A rejected INSERT, for
                    ' example on a constraint violation, comes back as a SqlException and goes to
                    ' the Catch.
                    scCommand.ExecuteNonQuery()
                End Using
                ' Closes the connection as soon as the statement is done; the enclosing Using
                ' still disposes it if anything above throws first.
                scConnection.Close()
            End Using
            ' Reached only after ExecuteNonQuery has returned without error, so a returned Guid
            ' always names a row this call inserted.
            Return guidItemID
        Catch exApp As Exception
            ' Any failure, including a SqlException or a failure to open the connection, is
            ' rethrown with the method name in front. For example: "clsDBItem_tracking.Insert:
            ' Error inserting record to table "Item_tracking": " followed by the original message.
            ' The original stays reachable as InnerException for callers that need its type or SQL
            ' error number. The same wrapping ends every method below.
            Throw New ApplicationException("clsDBItem_tracking.Insert: Error inserting record to table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new row in the Item_tracking table.
    ''' </summary>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Sub Insert(ByVal guidItemID As Guid, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?)
        ' Same insert as the generating overload, except that the caller supplies ItemID. The
        ' value is not checked here, so whether a repeated ItemID is rejected depends only on the
        ' table's constraints.
        Try
            Dim strSQL As String = "INSERT INTO [Item_tracking] ([ItemID], [PeerKey], [ModifiedUTCTime]) VALUES (@ItemID, @PeerKey, @ModifiedUTCTime)"

            ' Own connection again: opened for this single statement and released by the Using
            ' block.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The caller's key is bound unchanged; nothing is returned, since the caller
                    ' already holds it.
                    scCommand.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                    ' Same null mapping as the other inserts: a missing value becomes SQL NULL
                    ' through DBNull.Value, never Nothing.
                    If Not guidPeerKey.HasValue Then
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                    End If
                    ' Dates outside the SQL datetime range are not caught here; they fail only
                    ' when the statement executes.
                    If Not dtModifiedUTCTime.HasValue Then
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    scCommand.ExecuteNonQuery()
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            ' All six insert overloads share the "clsDBItem_tracking.Insert" prefix, so the
            ' message alone does not show which overload failed; the InnerException's stack trace
            ' does.
            Throw New ApplicationException("clsDBItem_tracking.Insert: Error inserting record to table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Function Insert(ByVal scConnection As SqlConnection, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?) As Guid
        ' Runs on the caller's connection, which ExecuteNonQuery needs to be already open. The
        ' method never opens, closes or disposes it, so many inserts can share one connection. If
        ' that connection has a pending local transaction, SqlClient refuses this command because
        ' it carries no Transaction, and the transaction overload has to be used instead.
        Try
            Dim strSQL As String = "INSERT INTO [Item_tracking] ([ItemID], [PeerKey], [ModifiedUTCTime]) VALUES (@ItemID, @PeerKey, @ModifiedUTCTime)"
            ' Generated before the command is built, so the value is fixed even if binding or
            ' execution fails afterwards.
            Dim guidItemID As Guid = Guid.NewGuid()

            ' Only the command is disposed at the end of this block; the connection stays open and
            ' remains the caller's to close.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                If Not guidPeerKey.HasValue Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                scCommand.ExecuteNonQuery()
            End Using
            ' Returned only after ExecuteNonQuery succeeds on the caller's connection.
            Return guidItemID
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.Insert: Error inserting record to table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidItemID As Guid, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?)
        ' Caller's connection and caller's key: nothing is generated and nothing is returned, and
        ' the connection is left in the state it was passed in.
        Try
            Dim strSQL As String = "INSERT INTO [Item_tracking] ([ItemID], [PeerKey], [ModifiedUTCTime]) VALUES (@ItemID, @PeerKey, @ModifiedUTCTime)"

            ' The command borrows the connection; disposing the command at End Using does not
            ' touch it.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                If Not guidPeerKey.HasValue Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' A connection that was never opened makes this call throw
                ' InvalidOperationException, which the Catch wraps like any database error.
                scCommand.ExecuteNonQuery()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.Insert: Error inserting record to table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object</param>
    ''' <param name="stTransaction">An instance of a SqlTransaction object</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?) As Guid
        ' Enlists the insert in stTransaction, which must belong to scConnection or SqlClient
        ' throws before executing. The row becomes permanent only when the caller commits; after a
        ' rollback the returned Guid names no row.
        Try
            Dim strSQL As String = "INSERT INTO [Item_tracking] ([ItemID], [PeerKey], [ModifiedUTCTime]) VALUES (@ItemID, @PeerKey, @ModifiedUTCTime)"
            ' The key is generated even though the transaction may later roll back, and it is not
            ' reused by anything here.
            Dim guidItemID As Guid = Guid.NewGuid()

            ' Passing the transaction to the constructor sets the command's Transaction property,
            ' which SqlClient requires whenever the connection has a pending local transaction.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                If Not guidPeerKey.HasValue Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Executes inside the transaction, so other connections may be blocked from this
                ' new row until the caller commits or rolls back, depending on their isolation
                ' level.
                scCommand.ExecuteNonQuery()
            End Using
            Return guidItemID
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.Insert: Error inserting record to table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object</param>
    ''' <param name="stTransaction">An instance of a SqlTransaction object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidItemID As Guid, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?)
        ' Transactional insert with a caller-chosen ItemID. The rules for stTransaction are the
        ' same as in the generating transactional overload.
        Try
            Dim strSQL As String = "INSERT INTO [Item_tracking] ([ItemID], [PeerKey], [ModifiedUTCTime]) VALUES (@ItemID, @PeerKey, @ModifiedUTCTime)"

            ' The command joins the caller's transaction; the key comes straight from the caller.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                If Not guidPeerKey.HasValue Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' If the INSERT fails, the exception is wrapped and rethrown, but no rollback
                ' happens here; ending the transaction stays with the caller.
                scCommand.ExecuteNonQuery()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.Insert: Error inserting record to table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub
#End Region

#Region "Update Code"
    ''' <summary>
    ''' Updates an existing row in the Item_tracking table.
    ''' </summary>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Sub Update(ByVal guidItemID As Guid, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?)
        ' Updates by read-modify-write rather than with a direct UPDATE statement. The SELECT
        ' below loads the matching row into a DataTable, its values are changed in memory, and
        ' SqlDataAdapter.Update sends an UPDATE generated by SqlCommandBuilder. That is two round
        ' trips on one connection.
        Try
            ' SqlCommandBuilder derives its UPDATE from this SELECT. The statement must therefore
            ' stay a single-table query that returns a primary-key or unique column; otherwise no
            ' UPDATE can be generated and the adapter's Update fails.
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            ' The self-owned connection stays open across both the read and the write-back.
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid, the same type
                    ' the inserts set explicitly.
                    scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        ' Creating the builder hooks it to the adapter's update events. It must
                        ' stay undisposed until sdrAdapter.Update has run, which is why the whole
                        ' read-modify-write sits inside this Using.
                        Using scBuilder As New SqlCommandBuilder(sdrAdapter)
                            Dim dtData As New DataTable("Item_tracking")

                            ' Fill adds the three columns and any matching rows; with no match,
                            ' the table has its columns but zero rows.
                            sdrAdapter.Fill(dtData)

                            ' Only the first row is changed, so if several rows shared one ItemID
                            ' the others would keep their values.
                            If dtData.Rows.Count > 0 Then
                                ' Writes back the same key the row was found by, so the stored key
                                ' stays as it was.
                                dtData.Rows(0)("ItemID") = guidItemID
                                ' Every column is overwritten by this overload: a missing PeerKey
                                ' sets the column to NULL rather than leaving the stored value
                                ' alone.
                                If Not guidPeerKey.HasValue Then
                                    dtData.Rows(0)("PeerKey") = DBNull.Value
                                Else
                                    dtData.Rows(0)("PeerKey") = guidPeerKey
                                End If
                                If Not dtModifiedUTCTime.HasValue Then
                                    dtData.Rows(0)("ModifiedUTCTime") = DBNull.Value
                                Else
                                    dtData.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                                End If

                                ' The generated UPDATE finds the row by all of its originally read
                                ' values, not just by ItemID. If another writer changed the row
                                ' between Fill and this call, no row is affected and Update throws
                                ' DBConcurrencyException, which the Catch wraps.
                                sdrAdapter.Update(dtData)
                            Else
                                ' Raised inside the Try, so the Catch wraps it too. The caller
                                ' sees "clsDBItem_tracking.Update: Error updating record in table
                                ' "Item_tracking": Record not found in table "Item_tracking"."
                                ' with this exception as InnerException.
                                Throw New ApplicationException("Record not found in table ""Item_tracking"".")
                            End If
                        End Using
                    End Using
                End Using
                ' Closes the connection once the write-back has finished; the Using also covers
                ' the error paths.
                scConnection.Close()
            End Using
        Catch exApp As Exception
            ' The wrapped exception can come from the read, from the not-found check or from the
            ' write-back; only the InnerException tells them apart.
            Throw New ApplicationException("clsDBItem_tracking.Update: Error updating record in table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Updates an existing row in the Item_tracking table.
    ''' </summary>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="aspParams">A variable number of SqlParameter objects.</param>
    Public Shared Sub Update(ByVal guidItemID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Partial update: only columns named by the parameters change, and the others keep the
        ' values just read. For example, Update(id, New SqlParameter("@PeerKey", otherGuid))
        ' rewrites PeerKey and leaves ModifiedUTCTime as stored.
        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key goes to the lookup only; it is not part of the values written back
                    ' unless a parameter names ItemID.
                    scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        Using scBuilder As New SqlCommandBuilder(sdrAdapter)
                            Dim dtData As New DataTable("Item_tracking")

                            sdrAdapter.Fill(dtData)

                            ' For a missing ItemID the loop never runs, and the wrapped not-found
                            ' exception is thrown even when no parameters were passed.
                            If dtData.Rows.Count > 0 Then
                                ' Each name, with its '@' removed, must equal one of the three
                                ' filled columns. An unknown name makes the DataRow indexer throw
                                ' ArgumentException before Update runs, so nothing is written for
                                ' any parameter.
                                For Each spParam As SqlParameter In aspParams
                                    ' A Value of Nothing becomes DBNull.Value, which clears the
                                    ' column; a parameter already holding DBNull.Value takes the
                                    ' Else branch with the same outcome.
                                    If spParam.Value Is Nothing Then
                                        ' Chr(64) is the '@' character, and Trim strips it from
                                        ' both ends, so "@PeerKey" becomes "PeerKey" and a name
                                        ' given without '@' is used unchanged. Only the
                                        ' parameter's name and Value are read; its SqlDbType plays
                                        ' no part in an update.
                                        dtData.Rows(0)(spParam.ParameterName.Trim(New Char() {Chr(64)})) = DBNull.Value
                                    Else
                                        ' The DataRow converts the value to the column's type, so
                                        ' a value that cannot be converted, such as text for the
                                        ' Guid column, throws here. A parameter named "@ItemID"
                                        ' changes the key itself, because the generated UPDATE
                                        ' locates the row by its original values.
                                        dtData.Rows(0)(spParam.ParameterName.Trim(New Char() {Chr(64)})) = spParam.Value
                                    End If
                                Next

                                ' With an empty parameter array no row is changed and Update sends
                                ' no statement, so the call then only confirms that the row
                                ' exists.
                                sdrAdapter.Update(dtData)
                            Else
                                Throw New ApplicationException("Record not found in table ""Item_tracking"".")
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            ' The same wrapping applies to a bad column name, a conversion failure and a
            ' concurrency conflict.
            Throw New ApplicationException("clsDBItem_tracking.Update: Error updating record in table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub


    ''' <summary>
    ''' Updates an existing row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object.</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidItemID As Guid, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?)
        ' Uses the caller's connection for both the SELECT and the UPDATE. Fill and Update each
        ' open a closed connection themselves and close it again afterwards, so a connection
        ' passed in closed still works, at the cost of opening twice. An open connection is left
        ' open.
        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            ' No transaction is attached, so this fails if the connection has a pending local
            ' transaction; use the transaction overload in that case.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using scBuilder As New SqlCommandBuilder(sdrAdapter)
                        Dim dtData As New DataTable("Item_tracking")

                        ' Reads the current row on the shared connection; the connection's state
                        ' after Fill matches its state before.
                        sdrAdapter.Fill(dtData)

                        ' A missing key leads to the not-found exception, wrapped by the Catch
                        ' with the Update prefix.
                        If dtData.Rows.Count > 0 Then
                            dtData.Rows(0)("ItemID") = guidItemID
                            If Not guidPeerKey.HasValue Then
                                dtData.Rows(0)("PeerKey") = DBNull.Value
                            Else
                                dtData.Rows(0)("PeerKey") = guidPeerKey
                            End If
                            If Not dtModifiedUTCTime.HasValue Then
                                dtData.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtData.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' Same optimistic check as the self-connecting overload: a row changed
                            ' by someone else since Fill raises DBConcurrencyException.
                            sdrAdapter.Update(dtData)
                        Else
                            ' The connection is not closed or disposed on this path either; it
                            ' stays with the caller.
                            Throw New ApplicationException("Record not found in table ""Item_tracking"".")
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.Update: Error updating record in table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Updates an existing row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object.</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="aspParams">A variable number of SqlParameter objects.</param>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidItemID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Partial update on the caller's connection. The rules for names and values are the same
        ' as in the self-connecting ParamArray overload.
        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            ' The command, adapter and builder are all created and disposed within this call,
            ' while the connection outlives them.
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using scBuilder As New SqlCommandBuilder(sdrAdapter)
                        Dim dtData As New DataTable("Item_tracking")

                        ' Fill opens the connection only if it is closed, and returns it to the
                        ' state it found it in.
                        sdrAdapter.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' Names are matched against the filled columns after '@' is stripped,
                            ' in the order given. If the same column appears twice, the later
                            ' parameter's value wins.
                            For Each spParam As SqlParameter In aspParams
                                If spParam.Value Is Nothing Then
                                    dtData.Rows(0)(spParam.ParameterName.Trim(New Char() {Chr(64)})) = DBNull.Value
                                Else
                                    dtData.Rows(0)(spParam.ParameterName.Trim(New Char() {Chr(64)})) = spParam.Value
                                End If
                            Next

                            ' Sends one UPDATE for the changed row; if the array was empty,
                            ' nothing is sent.
                            sdrAdapter.Update(dtData)
                        Else
                            Throw New ApplicationException("Record not found in table ""Item_tracking"".")
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            ' A bad parameter name is reported here wrapped, with the DataRow's ArgumentException
            ' as InnerException.
            Throw New ApplicationException("clsDBItem_tracking.Update: Error updating record in table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub


    ''' <summary>
    ''' Updates an existing row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object.</param>
    ''' <param name="stTransaction">An instance of a SqlTransaction object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="guidPeerKey">A Nullable Guid value for PeerKey Column.</param>
    ''' <param name="dtModifiedUTCTime">A Nullable DateTime value for ModifiedUTCTime Column.</param>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidItemID As Guid, ByVal guidPeerKey As Guid?, ByVal dtModifiedUTCTime As DateTime?)
        ' Transactional full update. The reading SELECT is enlisted in stTransaction, which
        ' SqlClient demands when the connection has a pending local transaction. Ending the
        ' transaction is left to the caller.
        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            ' The transaction travels on the SELECT command; the builder's UPDATE is derived from
            ' this same command.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using scBuilder As New SqlCommandBuilder(sdrAdapter)
                        Dim dtData As New DataTable("Item_tracking")

                        ' Inside the transaction, the read sees uncommitted changes already made
                        ' by this same transaction.
                        sdrAdapter.Fill(dtData)

                        ' A row inserted earlier in the same uncommitted transaction is found
                        ' here.
                        If dtData.Rows.Count > 0 Then
                            dtData.Rows(0)("ItemID") = guidItemID
                            If Not guidPeerKey.HasValue Then
                                dtData.Rows(0)("PeerKey") = DBNull.Value
                            Else
                                dtData.Rows(0)("PeerKey") = guidPeerKey
                            End If
                            If Not dtModifiedUTCTime.HasValue Then
                                dtData.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtData.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' A failure here is wrapped but not rolled back; the caller decides
                            ' what happens to the transaction.
                            sdrAdapter.Update(dtData)
                        Else
                            Throw New ApplicationException("Record not found in table ""Item_tracking"".")
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            ' Same message prefix as the other update overloads.
            Throw New ApplicationException("clsDBItem_tracking.Update: Error updating record in table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Updates an existing row in the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open/available SqlConnection object.</param>
    ''' <param name="stTransaction">An instance of a SqlTransaction object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    ''' <param name="aspParams">A variable number of SqlParameter objects.</param>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidItemID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        ' Transactional partial update: only the named columns change, on the caller's connection
        ' and within stTransaction.
        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            ' The command carries the caller's transaction, as the read requires when the
            ' connection has a pending local transaction.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using scBuilder As New SqlCommandBuilder(sdrAdapter)
                        Dim dtData As New DataTable("Item_tracking")

                        sdrAdapter.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' Each parameter maps to a column by name without '@'; an unknown name
                            ' stops the call before anything is written within the transaction.
                            For Each spParam As SqlParameter In aspParams
                                If spParam.Value Is Nothing Then
                                    dtData.Rows(0)(spParam.ParameterName.Trim(New Char() {Chr(64)})) = DBNull.Value
                                Else
                                    dtData.Rows(0)(spParam.ParameterName.Trim(New Char() {Chr(64)})) = spParam.Value
                                End If
                            Next

                            ' Writes only the modified row; with no parameters, nothing is sent.
                            sdrAdapter.Update(dtData)
                        Else
                            Throw New ApplicationException("Record not found in table ""Item_tracking"".")
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            ' The transaction stays open after this exception; rolling back is up to the caller.
            Throw New ApplicationException("clsDBItem_tracking.Update: Error updating record in table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

#End Region

#Region "Select Code"

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    Public Shared Function GetDataRow() As DataRow
        ' Returns the first row of the whole table, or Nothing when the table is empty. With no
        ' ORDER BY the server decides which row comes first, and every row is transferred even
        ' though only one is kept.
        Dim drData As DataRow = Nothing

        Try
            ' No WHERE clause: the statement reads the full table.
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        ' The table exists only to receive the fill; the method hands back one of
                        ' its rows.
                        Using dtData As New DataTable("Item_tracking")
                            sdrAdapter.Fill(dtData)

                            ' An empty result leaves drData as Nothing, so callers must test for
                            ' Nothing before reading columns.
                            If dtData.Rows.Count > 0 Then
                                ' The returned row holds the three columns, with DBNull.Value
                                ' wherever the database holds NULL.
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataRow: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Nothing is a normal result here, not an error; failures come only as the wrapped
        ' exception.
        Return drData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Like the parameterless GetDataRow, but with a WHERE clause built from the parameter
        ' names. Several parameters are joined with AND; an empty array reads the whole table.
        Dim drData As DataRow = Nothing

        Try
            ' Collects one "[Column] = @Column" condition per parameter.
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                ' For a parameter named "@PeerKey" this adds "[PeerKey] = @PeerKey". The bracketed
                ' column comes from the name with '@' stripped, and the placeholder is the name
                ' exactly as given. A name that is not one of the three columns makes the server
                ' reject the statement.
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            ' No parameters means no conditions, so the statement stays unfiltered and the first
            ' row of the whole table is returned.
            If asWhere.Count > 0 Then
                ' With "@PeerKey" and "@ModifiedUTCTime" the statement ends in " WHERE [PeerKey] =
                ' @PeerKey AND [ModifiedUTCTime] = @ModifiedUTCTime".
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' AddRange attaches the caller's own SqlParameter objects to this command.
                    ' SqlClient lets a parameter belong to only one collection at a time, so each
                    ' call needs its own parameter instances.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        Using dtData As New DataTable("Item_tracking")
                            ' A parameter holding DBNull.Value is compared with "=", which under
                            ' the default ANSI_NULLS setting matches no row, so NULL columns
                            ' cannot be found this way.
                            sdrAdapter.Fill(dtData)

                            If dtData.Rows.Count > 0 Then
                                ' Of the matching rows, only the first is returned; which one that
                                ' is, is up to the server.
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataRow: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Nothing when no row matched the conditions.
        Return drData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    Public Shared Function GetDataTable() As DataTable
        ' Returns every row in a table named Item_tracking. An empty database table yields a
        ' DataTable with the three columns and no rows, not Nothing.
        Dim dtData As DataTable

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        ' The table is created inside the Try, so if Fill fails the exception is
                        ' raised before the Return and no partly filled table reaches the caller.
                        dtData = New DataTable("Item_tracking")
                        sdrAdapter.Fill(dtData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            ' Connection or query failures come out wrapped, with the GetDataTable prefix.
            Throw New ApplicationException("clsDBItem_tracking.GetDataTable: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' The caller owns the returned table; the connection used to fill it is already closed.
        Return dtData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Filtered variant: builds the WHERE clause the same way as GetDataRow(ParamArray) and
        ' returns every matching row instead of the first.
        Dim dtData As DataTable

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            ' One AND-joined condition per parameter, in the order the parameters were passed.
            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The same parameter objects named in the WHERE text are bound here, so every
                    ' placeholder has a value.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        dtData = New DataTable("Item_tracking")
                        ' No match gives an empty table with its three columns.
                        sdrAdapter.Fill(dtData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataTable: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Never Nothing after a successful fill.
        Return dtData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    Public Shared Function GetDataSet() As DataSet
        ' Fills a new DataSet. Since no table name is given, the adapter names the result table
        ' "Table", so callers reach the rows through Tables(0) or Tables("Table"), not by the
        ' Item_tracking name.
        Dim dsData As DataSet

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        ' A fresh DataSet per call; nothing is shared with earlier results.
                        dsData = New DataSet
                        ' Adds one table holding all rows, or only the columns when the table is
                        ' empty.
                        sdrAdapter.Fill(dsData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataSet: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' The caller owns the returned DataSet.
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Filtered DataSet built with the same AND-joined conditions as the other ParamArray
        ' readers; the result table is again named "Table".
        Dim dsData As DataSet

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            ' Each parameter contributes one "[Column] = @Name" condition.
            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The caller's parameter objects become part of this command.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        dsData = New DataSet
                        ' Rows matching all conditions go into the DataSet's single result table.
                        sdrAdapter.Fill(dsData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataSet: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    Public Shared Function GetRecord(ByVal guidItemID As Guid) As DataSet
        ' Looks rows up by key. The DataSet holds one table with every row whose ItemID matches,
        ' and an empty table, not Nothing, when the key is absent.
        Dim dsData As DataSet

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The Guid is bound as uniqueidentifier by AddWithValue's type inference.
                    scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        dsData = New DataSet
                        ' No match still creates the result table, with columns and zero rows.
                        sdrAdapter.Fill(dsData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetRecord: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Callers check Tables(0).Rows.Count to tell whether the key exists.
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Same statement and result shape as GetDataSet(ParamArray); only the method name in the
        ' error message differs.
        Dim dsData As DataSet

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                ' Conditions are built from the parameter names, as in the other filtered readers.
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Binds the caller's parameter instances to this command.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdrAdapter As New SqlDataAdapter(scCommand)
                        dsData = New DataSet
                        sdrAdapter.Fill(dsData)
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exApp As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New ApplicationException("clsDBItem_tracking.GetRecord: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection) As DataRow
        ' Whole-table, first-row read on the caller's connection. Fill opens a closed connection
        ' for the length of the query and closes it again, while an open one is left open.
        Dim drData As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using dtData As New DataTable("Item_tracking")
                        ' Reads every row although only the first is kept.
                        sdrAdapter.Fill(dtData)

                        ' An empty table yields Nothing.
                        If dtData.Rows.Count > 0 Then
                            drData = dtData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataRow: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Nothing or the first row; the connection is left as it was.
        Return drData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Filtered first-row read on the caller's connection, with the same WHERE rules as the
        ' self-connecting version.
        Dim drData As DataRow = Nothing

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            ' Builds one condition per parameter from its name.
            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Every placeholder in the built WHERE text gets its value from the matching
                ' parameter.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using dtData As New DataTable("Item_tracking")
                        sdrAdapter.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            drData = dtData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataRow: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Nothing when no row matches.
        Return drData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection) As DataTable
        ' Whole-table read into a DataTable named Item_tracking, on the caller's connection.
        Dim dtData As DataTable

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    ' The table is created only once the command and adapter exist, so it is never
                    ' returned half-built.
                    dtData = New DataTable("Item_tracking")
                    sdrAdapter.Fill(dtData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataTable: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' An empty table, not Nothing, when there are no rows.
        Return dtData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Filtered DataTable read on the caller's connection.
        Dim dtData As DataTable

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' The parameter objects now belong to this command's collection.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dtData = New DataTable("Item_tracking")
                    sdrAdapter.Fill(dtData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataTable: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' All matching rows, possibly none.
        Return dtData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection) As DataSet
        ' Whole-table DataSet read on the caller's connection; the rows land in a table named
        ' "Table".
        Dim dsData As DataSet

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    ' A new DataSet per call.
                    dsData = New DataSet
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataSet: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' The connection stays open if it was open on entry.
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Filtered DataSet read on the caller's connection, with the same condition building as
        ' the other ParamArray overloads.
        Dim dsData As DataSet

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' The caller's parameters are bound to the built statement.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataSet: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' The rows sit in the DataSet's "Table".
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidItemID As Guid) As DataSet
        ' Key lookup on the caller's connection; an absent key gives an empty result table.
        Dim dsData As DataSet

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' The key is bound with its type inferred from the Guid.
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetRecord: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Never Nothing after a successful fill.
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Filtered key-style lookup on the caller's connection, identical in SQL to GetDataSet
        ' with parameters.
        Dim dsData As DataSet

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Binds the caller's parameter objects.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetRecord: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Returns the DataSet filled with the matching rows.
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataRow
        ' Transactional read: the SELECT runs in stTransaction, so it sees rows the same
        ' transaction has inserted or changed but not yet committed.
        Dim drData As DataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            ' The transaction must belong to scConnection, or SqlClient throws before the query
            ' runs.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using dtData As New DataTable("Item_tracking")
                        sdrAdapter.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' The first row of the whole table as seen inside the transaction.
                            drData = dtData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataRow: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        Return drData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataRow
        ' Filtered first-row read inside the caller's transaction.
        Dim drData As DataRow = Nothing

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            ' One condition per parameter, joined with AND below.
            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next
            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The parameter instances join this transactional command.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    Using dtData As New DataTable("Item_tracking")
                        sdrAdapter.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            drData = dtData.Rows(0)
                        End If
                    End Using
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataRow: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Nothing when no row matches within the transaction's view.
        Return drData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable
        ' Whole-table DataTable read inside the caller's transaction.
        Dim dtData As DataTable

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            ' The command carries the transaction, as required on a connection with a pending
            ' local transaction.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dtData = New DataTable("Item_tracking")
                    sdrAdapter.Fill(dtData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataTable: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Includes rows added by this transaction that are not yet committed.
        Return dtData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable
        ' Filtered DataTable read inside the caller's transaction.
        Dim dtData As DataTable

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next
            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            ' The transactional command receives the built WHERE text.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dtData = New DataTable("Item_tracking")
                    sdrAdapter.Fill(dtData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataTable: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' All matching rows as seen by the transaction.
        Return dtData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet
        ' Whole-table DataSet read inside the caller's transaction; the rows land in "Table".
        Dim dsData As DataSet

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet
                    ' One result table is added to the new DataSet.
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataSet: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Filtered DataSet read inside the caller's transaction.
        Dim dsData As DataSet

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Binds the caller's parameter instances.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet()
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetDataSet: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidItemID As Guid) As DataSet
        ' Key lookup inside the transaction, so a row inserted earlier in the same uncommitted
        ' transaction is found.
        Dim dsData As DataSet

        Try
            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The key's type is inferred from the Guid.
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetRecord: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' An empty result table when the key is absent.
        Return dsData
    End Function

    ''' <summary>
    ''' Retrieves data from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="aspParams">A params array of SqlParameter objects to search on.</param>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet
        ' Filtered lookup inside the caller's transaction, matching GetDataSet(ParamArray) in SQL
        ' and result shape.
        Dim dsData As DataSet

        Try
            Dim asWhere As New List(Of String)

            Dim strSQL As String = "SELECT [ItemID], [PeerKey], [ModifiedUTCTime] FROM [Item_tracking]"

            For Each spParam As SqlParameter In aspParams
                asWhere.Add("[" + spParam.ParameterName.Trim(New Char() {Chr(64)}) + "] = " + spParam.ParameterName)
            Next

            If asWhere.Count > 0 Then
                strSQL += " WHERE " + Join(asWhere.ToArray, " AND ")
            End If

            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' The caller's parameters become part of this command.
                scCommand.Parameters.AddRange(aspParams)

                Using sdrAdapter As New SqlDataAdapter(scCommand)
                    dsData = New DataSet
                    sdrAdapter.Fill(dsData)
                End Using
            End Using
        Catch exApp As Exception
            Throw New ApplicationException("clsDBItem_tracking.GetRecord: Error retrieving data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
        ' Returns the DataSet with the matching rows.
        Return dsData
    End Function

#End Region

#Region "Delete Code"

    ''' <summary>
    ''' Deletes a row from the Item_tracking table.
    ''' </summary>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    Public Shared Sub Delete(ByVal guidItemID As Guid)
        ' Deletes every row whose ItemID matches. The affected-row count is ignored, so deleting a
        ' key that does not exist completes without error.
        Try
            Dim strSQL As String = "DELETE FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The key's type is inferred from the Guid, matching the uniqueidentifier used
                    ' elsewhere.
                    scCommand.Parameters.AddWithValue("@ItemID", guidItemID)
                    ' Zero affected rows is not treated as a failure.
                    scCommand.ExecuteNonQuery()
                End Using
                ' Closes the connection as soon as the delete has run; the Using also disposes it
                ' on error.
                scConnection.Close()
            End Using
        Catch exApp As Exception
            ' Only database or connection failures reach here, since a missing key is not an
            ' error.
            Throw New ApplicationException("clsDBItem_tracking.Delete: Error deleting data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a row from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    Public Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidItemID As Guid)
        ' The caller's connection must already be open for ExecuteNonQuery; unlike the
        ' adapter-based methods, nothing here opens it.
        Try
            Dim strSQL As String = "DELETE FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)
                ' The result count is discarded, so the caller cannot tell whether a row was
                ' removed.
                scCommand.ExecuteNonQuery()
            End Using
        Catch exApp As Exception
            ' The connection is left for the caller to close, even after a failure.
            Throw New ApplicationException("clsDBItem_tracking.Delete: Error deleting data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a row from the Item_tracking table.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="guidItemID">A Guid value for ItemID Column.</param>
    Public Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidItemID As Guid)
        ' Transactional delete: the row is gone for good only after the caller commits, and a
        ' rollback restores it.
        Try
            Dim strSQL As String = "DELETE FROM [Item_tracking] WHERE [ItemID] = @ItemID"

            ' The command joins stTransaction, which must belong to scConnection.
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@ItemID", guidItemID)
                ' A missing key deletes nothing and raises no error.
                scCommand.ExecuteNonQuery()
            End Using
        Catch exApp As Exception
            ' No rollback is attempted; the transaction stays open for the caller to end.
            Throw New ApplicationException("clsDBItem_tracking.Delete: Error deleting data from table ""Item_tracking"": " & exApp.Message, exApp)
        End Try
    End Sub

#End Region

End Class
