' Provides Shared methods that insert, update, read and delete rows of the Description_tracking
' table, whose columns are DescriptionID, PeerKey and ModifiedUTCTime. Most operations come in
' three forms: one that opens its own SqlConnection from g_strConnectionString and closes it
' again, one that runs on a connection the caller passes in, and one that also binds the command
' to a caller's SqlTransaction so several calls commit or roll back together. Typed arguments that
' are Nothing are written as SQL NULL. The ParamArray overloads turn each SqlParameter name into a
' column equality test, or into the column to change. Every method catches any exception and
' rethrows an ApplicationException naming the method and table, with the original kept as
' InnerException.
Imports System.Data.SqlClient

''' <summary>
''' Holds only Shared methods, one overloaded family per statement kind, so callers never create an
''' instance. Friend keeps it inside this assembly and NotInheritable stops subclassing.
''' </summary>
Friend NotInheritable Class clsDBDescription_tracking

#Region "Insert Queries"

    ''' <summary>
    ''' Adds one row under a newly generated DescriptionID, using a connection it opens and closes
    ''' itself. It returns that ID so the caller can later pass it to Update, GetRecord or Delete. A
    ''' Nothing PeerKey or ModifiedUTCTime is stored as NULL.
    ''' </summary>
    Public Overloads Shared Function Insert( _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    ) As Guid

        Dim strSql As String
        Dim guidGetInserted As Guid

        Try
            ' The column list and parameter names are written out again in every Insert overload.
            ' Adding a column means changing all six statements and the parameter blocks under
            ' them.
            strSql = "INSERT INTO [Description_tracking] ([DescriptionID], [PeerKey], [ModifiedUTCTime]) VALUES (@DescriptionID, @PeerKey, @ModifiedUTCTime)"

            ' The key is created on the client before the statement runs. The value returned at
            ' the end is therefore exactly what was written, and nothing has to be read back from
            ' the server.
            guidGetInserted = Guid.NewGuid()

            ' Each call gets a new connection. This overload therefore cannot take part in a
            ' transaction the caller has open on some other connection.
            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    ' The parameter type is set explicitly to UniqueIdentifier rather than
                    ' inferred, so the Guid is sent as a native SQL uniqueidentifier.
                    scCommand.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidGetInserted

                    ' HasValue = False is the Nothing case of Guid?. SqlParameter needs
                    ' DBNull.Value to send SQL NULL, so an empty nullable cannot be assigned
                    ' directly.
                    If (guidPeerKey.HasValue = False) Then
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                    End If

                    ' SqlDbType.DateTime accepts only dates from 1753-01-01 through 9999-12-31 and
                    ' stores times to about 1/300 of a second. A value such as DateTime.MinValue
                    ' fails at ExecuteNonQuery, and a time such as 12:00:00.0015 is rounded when
                    ' stored.
                    If (dtModifiedUTCTime.HasValue = False) Then
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' The affected-row count is ignored. A server-side rejection, such as a
                    ' constraint violation, surfaces as a SqlException that the Catch below wraps.
                    scCommand.ExecuteNonQuery()

                End Using

                ' Close runs only on the success path. If anything above throws, the Using block
                ' still disposes the connection.
                scConnection.Close()

            End Using

        Catch ex As Exception

            ' Any failure, from opening the connection onward, is rethrown as an
            ' ApplicationException. Its message starts with the method name and table and ends
            ' with the original message, and the original stays available as InnerException.
            Throw New ApplicationException("clsDBDescription_tracking.Insert: Error inserting record to table ""Description_tracking"": " & ex.Message, ex)

        End Try

        ' This line is reached only when nothing threw, because the Catch always rethrows. The
        ' caller therefore never receives an ID for a row that was not written.
        Insert = guidGetInserted

    End Function


    ''' <summary>
    ''' Works like the generating overload, but the caller supplies DescriptionID and nothing is
    ''' returned. Whether a repeated key is rejected depends on the constraints defined on the
    ''' table.
    ''' </summary>
    Public Overloads Shared Sub Insert( _
        ByVal guidDescriptionID As Guid, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    )

        Dim strSql As String

        Try
            strSql = "INSERT INTO [Description_tracking] ([DescriptionID], [PeerKey], [ModifiedUTCTime]) VALUES (@DescriptionID, @PeerKey, @ModifiedUTCTime)"

            ' Opens a private connection in the same way as the first overload, and disposes it
            ' when the outer Using ends.
            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    ' The key comes straight from the caller, so the caller is responsible for
                    ' keeping keys unique, together with whatever the table itself enforces.
                    scCommand.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID

                    If (guidPeerKey.HasValue = False) Then
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                    End If

                    If (dtModifiedUTCTime.HasValue = False) Then
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    scCommand.ExecuteNonQuery()

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            ' The message text is the same in all six Insert overloads. The outer exception's
            ' stack trace, not the message, shows which overload failed.
            Throw New ApplicationException("clsDBDescription_tracking.Insert: Error inserting record to table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Generates and returns a new DescriptionID like the first overload, but runs on the caller's
    ''' connection and leaves it open. The connection must already be open, because ExecuteNonQuery
    ''' does not open it.
    ''' </summary>
    Public Overloads Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    ) As Guid

        Dim strSql As String
        Dim guidGetInserted As Guid

        Try
            strSql = "INSERT INTO [Description_tracking] ([DescriptionID], [PeerKey], [ModifiedUTCTime]) VALUES (@DescriptionID, @PeerKey, @ModifiedUTCTime)"

            guidGetInserted = Guid.NewGuid()

            ' There is no Open or Close here, because the connection's lifetime belongs to the
            ' caller. If that connection has a pending local transaction, SqlCommand refuses to
            ' execute without the transaction assigned, so use the transaction overload in that
            ' case.
            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidGetInserted

                If (guidPeerKey.HasValue = False) Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If

                If (dtModifiedUTCTime.HasValue = False) Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' On failure the caller's connection is left as it was, and the caller decides
                ' whether to keep using it.
                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Insert: Error inserting record to table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Insert = guidGetInserted

    End Function


    ''' <summary>
    ''' Takes a caller-supplied key and runs on a caller-supplied open connection. It follows the
    ''' same key and connection rules as the two overloads above and returns nothing.
    ''' </summary>
    Public Overloads Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal guidDescriptionID As Guid, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    )

        Dim strSql As String

        Try
            strSql = "INSERT INTO [Description_tracking] ([DescriptionID], [PeerKey], [ModifiedUTCTime]) VALUES (@DescriptionID, @PeerKey, @ModifiedUTCTime)"

            ' Only the command is disposed when this block ends. The connection stays open for the
            ' caller's next call.
            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID

                If (guidPeerKey.HasValue = False) Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If

                If (dtModifiedUTCTime.HasValue = False) Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Insert: Error inserting record to table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Generates the key and runs the insert inside the caller's transaction, so the row becomes
    ''' permanent only if the caller commits. After a rollback, the returned ID refers to no row.
    ''' </summary>
    Public Overloads Shared Function Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    ) As Guid

        Dim strSql As String
        Dim guidGetInserted As Guid

        Try
            strSql = "INSERT INTO [Description_tracking] ([DescriptionID], [PeerKey], [ModifiedUTCTime]) VALUES (@DescriptionID, @PeerKey, @ModifiedUTCTime)"

            guidGetInserted = Guid.NewGuid()

            ' Passing stTransaction binds the command to that transaction, which must have been
            ' started on scConnection. Otherwise SqlCommand throws when executing, and that error
            ' is wrapped below.
            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidGetInserted

                If (guidPeerKey.HasValue = False) Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If

                If (dtModifiedUTCTime.HasValue = False) Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Until the caller commits, the new row is visible to commands run in the same
                ' transaction, for example the transaction overloads of GetRecord.
                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Insert: Error inserting record to table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Insert = guidGetInserted

    End Function


    ''' <summary>
    ''' Writes a key the caller already holds, in the same unit of work as the caller's other
    ''' commands on this transaction. Commit or Rollback decides whether the row stays.
    ''' </summary>
    Public Overloads Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidDescriptionID As Guid, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    )

        Dim strSql As String

        Try
            strSql = "INSERT INTO [Description_tracking] ([DescriptionID], [PeerKey], [ModifiedUTCTime]) VALUES (@DescriptionID, @PeerKey, @ModifiedUTCTime)"

            ' The binding rule is the same as in the generating transaction overload:
            ' stTransaction must belong to scConnection.
            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID

                If (guidPeerKey.HasValue = False) Then
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey
                End If

                If (dtModifiedUTCTime.HasValue = False) Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Insert: Error inserting record to table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub

#End Region

#Region "Update Queries"

    ''' <summary>
    ''' Loads the row with the given DescriptionID into a DataTable, overwrites PeerKey and
    ''' ModifiedUTCTime with the arguments, and writes the row back through an UPDATE generated by
    ''' SqlCommandBuilder. Both columns are always replaced, and Nothing becomes NULL, so pass the
    ''' current value to keep a column unchanged.
    ''' </summary>
    Public Overloads Shared Sub Update( _
        ByVal guidDescriptionID As Guid, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    )

        Dim dtTable As DataTable
        Dim strSql As String

        Try
            ' This SELECT is also the template for the generated UPDATE. SqlCommandBuilder derives
            ' the SET and WHERE clauses from its columns, which requires the result to include a
            ' primary key or unique column.
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    ' AddWithValue infers UniqueIdentifier from the Guid value.
                    scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' The builder attaches itself to the adapter and supplies the UPDATE
                        ' command when Update runs. sdaAdapter.Update must therefore stay inside
                        ' this Using, because disposing the builder first would leave the adapter
                        ' with no command to send.
                        Using scb As New SqlCommandBuilder(sdaAdapter)

                            dtTable = New DataTable("Description_tracking")
                            ' Fill loads the matching rows and marks them Unchanged. As a result,
                            ' Update below sends only rows that were edited afterwards.
                            sdaAdapter.Fill(dtTable)

                            ' Only Rows(0) is edited. An empty result leads to the not-found
                            ' branch instead.
                            If (dtTable.Rows.Count > 0) Then

                                With dtTable.Rows(0)

                                    ' The key is assigned the same value it was found by, so the
                                    ' row keeps its identity.
                                    .Item("DescriptionID") = guidDescriptionID
                                    ' Uses the same Nothing-to-DBNull mapping as Insert, applied
                                    ' to a DataRow column instead of a command parameter.
                                    If (guidPeerKey.HasValue = False) Then
                                        .Item("PeerKey") = DBNull.Value
                                    Else
                                        .Item("PeerKey") = guidPeerKey
                                    End If
                                    If (dtModifiedUTCTime.HasValue = False) Then
                                        .Item("ModifiedUTCTime") = DBNull.Value
                                    Else
                                        .Item("ModifiedUTCTime") = dtModifiedUTCTime
                                    End If

                                End With

                                ' Sends one UPDATE for the modified row. The generated WHERE
                                ' compares against the values Fill read, so if another session
                                ' changed the row in between, no row is affected; the adapter then
                                ' raises DBConcurrencyException, which the Catch wraps.
                                sdaAdapter.Update(dtTable)

                            Else

                                ' This exception is thrown inside the Try, so the Catch wraps it
                                ' again. The caller sees, for example,
                                ' clsDBDescription_tracking.Update: Error updating record in table
                                ' "Description_tracking": Record not found in table
                                ' "Description_tracking". with this exception as InnerException.
                                Throw New ApplicationException("Record not found in table ""Description_tracking"".")

                            End If

                        End Using

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Update: Error updating record in table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    Public Overloads Shared Sub Update( _
        ByVal guidDescriptionID As Guid, _
        ByVal ParamArray aspParams() As SqlParameter _
    )

        Dim dtTable As DataTable
        Dim strSql As String
        Dim spParam As SqlParameter

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using scb As New SqlCommandBuilder(sdaAdapter)

                            dtTable = New DataTable("Description_tracking")
                            sdaAdapter.Fill(dtTable)

                            If (dtTable.Rows.Count > 0) Then

                                ' If aspParams is empty, the row stays Unchanged, and the Update
                                ' call below has nothing to send.
                                For Each spParam In aspParams

                                    ' A parameter whose Value is Nothing sets its column to NULL.
                                    ' Any other value is stored as given, and the DataTable
                                    ' converts it to the column's type.
                                    If (spParam.Value Is Nothing) Then
                                        ' Trim removes "@" from both ends, so "@ModifiedUTCTime"
                                        ' becomes "ModifiedUTCTime". A name that matches no column
                                        ' of the SELECT makes Item throw ArgumentException, which
                                        ' is wrapped below before anything is saved. Naming
                                        ' DescriptionID changes the key itself.
                                        dtTable.Rows(0).Item(spParam.ParameterName.Trim(New Char() {"@"c})) = DBNull.Value
                                    Else
                                        dtTable.Rows(0).Item(spParam.ParameterName.Trim(New Char() {"@"c})) = spParam.Value
                                    End If

                                Next

                                ' The row is written back through the builder's UPDATE, with the
                                ' same concurrency comparison as the typed overload.
                                sdaAdapter.Update(dtTable)

                            Else

                                Throw New ApplicationException("Record not found in table ""Description_tracking"".")

                            End If

                        End Using

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Update: Error updating record in table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Runs the typed update on the caller's connection. No Open is needed, because Fill and Update
    ''' open a closed connection themselves and close it again afterwards; an already open
    ''' connection is left open.
    ''' </summary>
    Public Overloads Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal guidDescriptionID As Guid, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    )

        Dim dtTable As DataTable
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            ' The connection is neither closed nor disposed here and stays with the caller.
            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using scb As New SqlCommandBuilder(sdaAdapter)

                        dtTable = New DataTable("Description_tracking")
                        ' If scConnection has a pending transaction, this command has none
                        ' assigned and Fill fails. Use the transaction overload in that case.
                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then

                            With dtTable.Rows(0)

                                .Item("DescriptionID") = guidDescriptionID
                                If (guidPeerKey.HasValue = False) Then
                                    .Item("PeerKey") = DBNull.Value
                                Else
                                    .Item("PeerKey") = guidPeerKey
                                End If
                                If (dtModifiedUTCTime.HasValue = False) Then
                                    .Item("ModifiedUTCTime") = DBNull.Value
                                Else
                                    .Item("ModifiedUTCTime") = dtModifiedUTCTime
                                End If

                            End With

                            ' Writes the edited row with the builder-generated UPDATE, under the
                            ' same concurrency rule as the connection-owning typed overload.
                            sdaAdapter.Update(dtTable)

                        Else

                            Throw New ApplicationException("Record not found in table ""Description_tracking"".")

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Update: Error updating record in table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Runs the partial update by parameter list on the caller's connection. Parameter names select
    ''' columns as in the connection-owning partial overload, and the connection handling follows
    ''' the typed overload above.
    ''' </summary>
    Public Overloads Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal guidDescriptionID As Guid, _
        ByVal ParamArray aspParams() As SqlParameter _
    )

        Dim dtTable As DataTable
        Dim strSql As String
        Dim spParam As SqlParameter

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using scb As New SqlCommandBuilder(sdaAdapter)

                        dtTable = New DataTable("Description_tracking")
                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then

                            ' Parameters are applied in array order. If two of them name the same
                            ' column, the last one wins.
                            For Each spParam In aspParams

                                If (spParam.Value Is Nothing) Then
                                    dtTable.Rows(0).Item(spParam.ParameterName.Trim(New Char() {"@"c})) = DBNull.Value
                                Else
                                    dtTable.Rows(0).Item(spParam.ParameterName.Trim(New Char() {"@"c})) = spParam.Value
                                End If

                            Next

                            sdaAdapter.Update(dtTable)

                        Else

                            Throw New ApplicationException("Record not found in table ""Description_tracking"".")

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Update: Error updating record in table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Runs the typed update with the SELECT inside the caller's transaction. The caller's Commit
    ''' or Rollback decides whether the change lasts.
    ''' </summary>
    Public Overloads Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidDescriptionID As Guid, _
        ByVal guidPeerKey As Guid?, _
        ByVal dtModifiedUTCTime As DateTime? _
    )

        Dim dtTable As DataTable
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            ' The transaction is given to the SELECT command, and the adapter and builder work
            ' from that command.
            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using scb As New SqlCommandBuilder(sdaAdapter)

                        dtTable = New DataTable("Description_tracking")
                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then

                            With dtTable.Rows(0)

                                .Item("DescriptionID") = guidDescriptionID
                                If (guidPeerKey.HasValue = False) Then
                                    .Item("PeerKey") = DBNull.Value
                                Else
                                    .Item("PeerKey") = guidPeerKey
                                End If
                                If (dtModifiedUTCTime.HasValue = False) Then
                                    .Item("ModifiedUTCTime") = DBNull.Value
                                Else
                                    .Item("ModifiedUTCTime") = dtModifiedUTCTime
                                End If

                            End With

                            ' On a concurrency conflict or a server error, the exception is
                            ' wrapped below. The caller's transaction stays open for the caller to
                            ' roll back.
                            sdaAdapter.Update(dtTable)

                        Else

                            Throw New ApplicationException("Record not found in table ""Description_tracking"".")

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Update: Error updating record in table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Runs the partial update inside the caller's transaction. Parameter names choose columns as
    ''' in the other ParamArray Update overloads.
    ''' </summary>
    Public Overloads Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidDescriptionID As Guid, _
        ByVal ParamArray aspParams() As SqlParameter _
    )

        Dim dtTable As DataTable
        Dim strSql As String
        Dim spParam As SqlParameter

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using scb As New SqlCommandBuilder(sdaAdapter)

                        dtTable = New DataTable("Description_tracking")
                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then

                            ' An empty array again leaves the row Unchanged, and nothing is
                            ' written.
                            For Each spParam In aspParams

                                If (spParam.Value Is Nothing) Then
                                    dtTable.Rows(0).Item(spParam.ParameterName.Trim(New Char() {"@"c})) = DBNull.Value
                                Else
                                    dtTable.Rows(0).Item(spParam.ParameterName.Trim(New Char() {"@"c})) = spParam.Value
                                End If

                            Next

                            sdaAdapter.Update(dtTable)

                        Else

                            Throw New ApplicationException("Record not found in table ""Description_tracking"".")

                        End If

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Update: Error updating record in table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub

#End Region

#Region "Get Functions"


#Region "Get Functions - No Transaction"

    ''' <summary>
    ''' Returns the first row of the whole table, or Nothing when the table is empty. There is no
    ''' ORDER BY, so the server decides which row comes first, and the result is predictable only
    ''' when the table holds at most one row.
    ''' </summary>
    Public Overloads Shared Function GetDataRow() As DataRow

        Dim drRow As DataRow = Nothing
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dtTable As New DataTable("Description_tracking")

                            sdaAdapter.Fill(dtTable)

                            ' drRow stays Nothing when Fill returned no rows, so callers must test
                            ' for Nothing before reading columns.
                            If (dtTable.Rows.Count > 0) Then drRow = dtTable.Rows(0)

                        End Using

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataRow: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return drRow

    End Function


    Public Overloads Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As DataRow

        Dim drRow As DataRow = Nothing
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                ' For example, parameters "@PeerKey" and "@ModifiedUTCTime" produce "[PeerKey] =
                ' @PeerKey" and "[ModifiedUTCTime] = @ModifiedUTCTime". The name goes into the SQL
                ' text, while the value travels as a parameter.
                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            ' With no parameters, the WHERE is left out and the whole table is queried. With the
            ' two parameters above, the text becomes ... FROM [Description_tracking] WHERE
            ' [PeerKey] = @PeerKey AND [ModifiedUTCTime] = @ModifiedUTCTime. A parameter holding
            ' DBNull compares with = NULL, which under standard SQL null rules matches no row.
            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    ' AddRange puts the caller's own SqlParameter objects into this command's
                    ' collection. A SqlParameter can belong to only one collection at a time, so
                    ' the same instances cannot be passed to another of these methods afterwards.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dtTable As New DataTable("Description_tracking")

                            sdaAdapter.Fill(dtTable)

                            If (dtTable.Rows.Count > 0) Then drRow = dtTable.Rows(0)

                        End Using

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataRow: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return drRow

    End Function


    ''' <summary>
    ''' Returns every row of the table in a DataTable named Description_tracking.
    ''' </summary>
    Public Overloads Shared Function GetDataTable() As DataTable

        Dim dtTable As DataTable
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        dtTable = New DataTable("Description_tracking")
                        ' Fill builds the columns from the result schema, so an empty table still
                        ' comes back with its three columns and no rows.
                        sdaAdapter.Fill(dtTable)

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataTable: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtTable

    End Function


    ''' <summary>
    ''' Returns a filtered DataTable. The WHERE is built the same way as in the filtered GetDataRow,
    ''' but every matching row is returned rather than only the first.
    ''' </summary>
    Public Overloads Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim dtTable As DataTable
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        dtTable = New DataTable("Description_tracking")
                        sdaAdapter.Fill(dtTable)

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataTable: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtTable

    End Function


    ''' <summary>
    ''' Returns all rows in a new DataSet. Fill(DataSet) without a source table name puts them in a
    ''' table called "Table", not "Description_tracking", so read the result as Tables(0) or
    ''' Tables("Table").
    ''' </summary>
    Public Overloads Shared Function GetDataSet() As DataSet

        Dim dtsDataSet As DataSet
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        dtsDataSet = New DataSet
                        sdaAdapter.Fill(dtsDataSet)

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataSet: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Returns a filtered DataSet. The WHERE follows the filtered GetDataRow, and the result table
    ''' is again named "Table".
    ''' </summary>
    Public Overloads Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dtsDataSet As DataSet
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        dtsDataSet = New DataSet
                        sdaAdapter.Fill(dtsDataSet)

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataSet: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads the rows whose DescriptionID equals the argument into a DataSet. An unknown key gives
    ''' a DataSet whose only table has no rows, not Nothing and not an exception.
    ''' </summary>
    Public Overloads Shared Function GetRecord( _
        ByVal guidDescriptionID As Guid _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        dtsDataSet = New DataSet
                        sdaAdapter.Fill(dtsDataSet)

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetRecord: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Builds the same filtered query as GetDataSet(aspParams) and returns the same shape. Only the
    ''' method name in the error message differs.
    ''' </summary>
    Public Overloads Shared Function GetRecord( _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        dtsDataSet = New DataSet
                        sdaAdapter.Fill(dtsDataSet)

                    End Using

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetRecord: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function

#End Region

#Region "Get Functions - With Connection"

    ''' <summary>
    ''' Reads the first row of the whole table on the caller's connection. The connection may be
    ''' open or closed, because Fill opens a closed one and closes it again afterwards.
    ''' </summary>
    Public Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection _
    ) As DataRow

        Dim drRow As DataRow = Nothing
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            ' Only the command and adapter are disposed; the caller's connection is not touched.
            Using scCommand As New SqlCommand(strSql, scConnection)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Description_tracking")

                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then drRow = dtTable.Rows(0)

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataRow: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return drRow

    End Function


    ''' <summary>
    ''' Reads the first matching row on the caller's connection. The WHERE and parameter rules match
    ''' the connection-owning GetDataRow(aspParams).
    ''' </summary>
    Public Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataRow

        Dim drRow As DataRow = Nothing
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Description_tracking")

                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then drRow = dtTable.Rows(0)

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataRow: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return drRow

    End Function


    ''' <summary>
    ''' Reads all rows into a DataTable named Description_tracking, using the caller's connection.
    ''' </summary>
    Public Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlConnection _
    ) As DataTable

        Dim dtTable As DataTable
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scCommand As New SqlCommand(strSql, scConnection)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtTable = New DataTable("Description_tracking")
                    sdaAdapter.Fill(dtTable)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataTable: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtTable

    End Function


    ''' <summary>
    ''' Reads a filtered DataTable on the caller's connection. An empty aspParams returns the whole
    ''' table.
    ''' </summary>
    Public Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataTable

        Dim dtTable As DataTable
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtTable = New DataTable("Description_tracking")
                    sdaAdapter.Fill(dtTable)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataTable: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtTable

    End Function


    ''' <summary>
    ''' Reads all rows into a DataSet on the caller's connection; the result table is named "Table".
    ''' </summary>
    Public Overloads Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scCommand As New SqlCommand(strSql, scConnection)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataSet: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads a filtered DataSet on the caller's connection, with the WHERE built from parameter
    ''' names as above.
    ''' </summary>
    Public Overloads Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataSet: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads by key on the caller's connection. An unknown key yields an empty table inside the
    ''' DataSet.
    ''' </summary>
    Public Overloads Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal guidDescriptionID As Guid _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetRecord: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads a filtered DataSet on the caller's connection. It is identical in result to
    ''' GetDataSet(scConnection, aspParams).
    ''' </summary>
    Public Overloads Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetRecord: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function

#End Region

#Region "Get Functions - With Connection & Transaction"

    ''' <summary>
    ''' Reads the first row of the whole table inside the caller's transaction, so rows this
    ''' transaction inserted but has not yet committed are included.
    ''' </summary>
    Public Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction _
    ) As DataRow

        Dim drRow As DataRow = Nothing
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            ' This form is needed when scConnection has an open transaction, because SqlCommand
            ' rejects execution on such a connection unless the command carries that transaction.
            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Description_tracking")

                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then drRow = dtTable.Rows(0)

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataRow: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return drRow

    End Function


    ''' <summary>
    ''' Reads the first matching row inside the caller's transaction, with the same WHERE rules as
    ''' the other filtered reads.
    ''' </summary>
    Public Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataRow

        Dim drRow As DataRow = Nothing
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Description_tracking")

                        sdaAdapter.Fill(dtTable)

                        If (dtTable.Rows.Count > 0) Then drRow = dtTable.Rows(0)

                    End Using

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataRow: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return drRow

    End Function


    ''' <summary>
    ''' Reads all rows into a DataTable inside the caller's transaction.
    ''' </summary>
    Public Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction _
    ) As DataTable

        Dim dtTable As DataTable
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtTable = New DataTable("Description_tracking")
                    sdaAdapter.Fill(dtTable)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataTable: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtTable

    End Function


    ''' <summary>
    ''' Reads a filtered DataTable inside the caller's transaction. The parameters are attached to
    ''' this command as in the other filtered reads.
    ''' </summary>
    Public Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataTable

        Dim dtTable As DataTable
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtTable = New DataTable("Description_tracking")
                    sdaAdapter.Fill(dtTable)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataTable: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtTable

    End Function


    ''' <summary>
    ''' Reads all rows into a DataSet, table named "Table", inside the caller's transaction.
    ''' </summary>
    Public Overloads Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataSet: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads a filtered DataSet inside the caller's transaction.
    ''' </summary>
    Public Overloads Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetDataSet: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads by key inside the caller's transaction, so it sees a row inserted earlier in that
    ''' transaction before it is committed.
    ''' </summary>
    Public Overloads Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidDescriptionID As Guid _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim strSql As String

        Try
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetRecord: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function


    ''' <summary>
    ''' Reads a filtered DataSet inside the caller's transaction. It returns the same result as
    ''' GetDataSet(scConnection, stTransaction, aspParams).
    ''' </summary>
    Public Overloads Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As DataSet

        Dim dtsDataSet As DataSet
        Dim lstWhere As List(Of String)
        Dim spParam As SqlParameter
        Dim strSql As String

        Try
            lstWhere = New List(Of String)
            strSql = "SELECT [DescriptionID], [PeerKey], [ModifiedUTCTime] FROM [Description_tracking]"

            For Each spParam In aspParams

                Call lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

            Next

            If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    dtsDataSet = New DataSet
                    sdaAdapter.Fill(dtsDataSet)

                End Using

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.GetRecord: Error retrieving data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

        Return dtsDataSet

    End Function

#End Region

#End Region

#Region "Delete Queries"

    ''' <summary>
    ''' Deletes every row whose DescriptionID equals the argument, on a connection of its own. A key
    ''' that matches nothing is not an error, because the affected-row count from ExecuteNonQuery is
    ''' discarded.
    ''' </summary>
    Public Overloads Shared Sub Delete( _
        ByVal guidDescriptionID As Guid _
    )

        Dim strSql As String

        Try
            strSql = "DELETE FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scConnection As New SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)

                    scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)
                    ' No transaction is involved, so the delete takes effect as soon as the
                    ' statement completes.
                    scCommand.ExecuteNonQuery()

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Delete: Error deleting data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Deletes on the caller's connection. Unlike Fill, ExecuteNonQuery does not open a closed
    ''' connection, so the connection must already be open.
    ''' </summary>
    Public Overloads Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal guidDescriptionID As Guid _
    )

        Dim strSql As String

        Try
            strSql = "DELETE FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scCommand As New SqlCommand(strSql, scConnection)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)
                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception

            Throw New ApplicationException("clsDBDescription_tracking.Delete: Error deleting data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub


    ''' <summary>
    ''' Deletes within the caller's transaction. The row is gone for good only after Commit, and a
    ''' Rollback restores it.
    ''' </summary>
    Public Overloads Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidDescriptionID As Guid _
    )

        Dim strSql As String

        Try
            strSql = "DELETE FROM [Description_tracking] WHERE [DescriptionID] = @DescriptionID"

            Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)

                scCommand.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)
                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception

            ' The wrapped message names Delete, so the message text alone tells this failure apart
            ' from Insert, Update or read failures.
            Throw New ApplicationException("clsDBDescription_tracking.Delete: Error deleting data from table ""Description_tracking"": " & ex.Message, ex)

        End Try

    End Sub

#End Region

End Class
