' Gives the rest of the program static create, read, update and delete access to the SQL Server
' table [Description] and its columns DescriptionID, DescriptionDescription and ModifiedUTCTime.
' Each operation has three overload families: one opens its own connection from the shared
' g_strConnectionString, one runs on a connection the caller passes in, and one also enlists its
' command in the caller's SqlTransaction. Values always travel as SqlParameters, with a null
' string or an empty Nullable date sent as DBNull. Every caught failure is rethrown as an
' ApplicationException that names the method and keeps the original as InnerException.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Synchronization
Imports Microsoft.Synchronization.Data
Imports Microsoft.Synchronization.Data.SqlServer
Imports Microsoft.Synchronization.Data.SqlServerCe
''' <summary>
''' NotInheritable with only Shared members and no fields, so callers never create an instance and
''' no state carries from one call to the next; the only outside value read is
''' g_strConnectionString. Friend keeps the class visible only inside its own assembly.
''' </summary>
Friend NotInheritable Class clsDBDescription

#Region "Insert"

    ' **************************************************************************************************
    '
    ' Insert builds and runs an INSERT SQL statement
    ' The INSERT statement is built on a set of SqlParameters that are built from the
    '   input parameters
    '
    ' **************************************************************************************************
    Public Shared Function Insert( _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                  ) As Guid

        ' Declared outside the Try so it can be returned after the connection is disposed;
        ' execution only reaches the Return when ExecuteNonQuery succeeded, because every failure
        ' leaves through the Throw in the Catch.
        Dim guidDescriptionID As Guid
        Try
            ' Column list and VALUES list are positional: the three parameter names added below
            ' must match these three placeholders exactly, or SqlClient reports an undeclared
            ' variable when the command runs.
            Const strSQL As String = "INSERT INTO [Description] " & _
                                     "([DescriptionID], [DescriptionDescription], [ModifiedUTCTime]) " & _
                                     "VALUES (@DescriptionID, @DescriptionDescription, @ModifiedUTCTime)"

            ' The key is made on the client, so the caller learns the new row's DescriptionID
            ' without a second query; it is made before the connection opens, so a failed Open
            ' simply discards it.
            guidDescriptionID = System.Guid.NewGuid
            ' Private connection built from the shared g_strConnectionString; the nested Using
            ' blocks dispose the command first and then the connection, even when an exception is
            ' thrown part way through.
            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' Typed as UniqueIdentifier explicitly rather than inferred, so the Guid is
                    ' sent in the same SQL type as the key column named in the INSERT.
                    comSQL.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID
                    ' A Nothing string is swapped for DBNull.Value so that the column is written
                    ' as SQL NULL; any other string, of whatever length, is sent as NVarChar with
                    ' its size taken from the value.
                    If strDescriptionDescription Is Nothing Then
                        comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = strDescriptionDescription
                    End If
                    ' An empty Nullable(Of DateTime) is written as SQL NULL; when HasValue is True
                    ' the DateTime is sent as given, with no time zone conversion done anywhere in
                    ' this method.
                    If dtModifiedUTCTime.HasValue = False Then
                        comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        ' SqlDbType.DateTime only holds dates from the year 1753 through 9999, so
                        ' a value such as DateTime.MinValue is accepted on this line but fails in
                        ' ExecuteNonQuery and reaches the caller as the wrapped
                        ' ApplicationException.
                        comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' The affected-row count returned here is ignored; a key or constraint
                    ' violation raised by the server arrives as a SqlException and is wrapped by
                    ' the Catch below.
                    comSQL.ExecuteNonQuery()
                End Using ' using comSQL
                ' On success the connection is closed here; if an exception is thrown first this
                ' line is skipped, but End Using still disposes the connection and so closes it.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Example: a server error "X" reaches the caller as "clsDBDescription.Insert: Error
            ' inserting record to table "Description": X", with the original exception, its type
            ' and its stack kept in InnerException.
            Throw New System.ApplicationException("clsDBDescription.Insert: Error inserting record to table ""Description"": " & ex.Message, ex)
        End Try

        ' Only reached on success; the key can then be passed to Update, GetRecord or Delete to
        ' address the same row.
        Return guidDescriptionID
    End Function ' Insert

    ' **************************************************************************************************
    '
    ' Insert builds and runs an INSERT SQL statement
    ' The INSERT statement is built on a set of SqlParameters that are built from the
    '   input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Insert( _
                    ByVal guidDescriptionID As Guid, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                  )

        ' Same INSERT as the generating overload, but the caller supplies DescriptionID; nothing
        ' here checks for an existing row first, so whether a repeated key is rejected is decided
        ' by the database and shows up as the wrapped exception.
        Try
            Const strSQL As String = "INSERT INTO [Description] " & _
                                     "([DescriptionID], [DescriptionDescription], [ModifiedUTCTime]) " & _
                                     "VALUES (@DescriptionID, @DescriptionDescription, @ModifiedUTCTime)"

            ' Own connection again, opened and disposed within this call, so the insert commits by
            ' itself as soon as ExecuteNonQuery returns.
            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' The caller's Guid is stored exactly as passed; this method applies no check
                    ' of any kind to its value.
                    comSQL.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID
                    ' Same null rule as the other overloads: Nothing becomes SQL NULL, any other
                    ' string is stored unchanged.
                    If strDescriptionDescription Is Nothing Then
                        comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = strDescriptionDescription
                    End If
                    ' A Nullable with no value becomes SQL NULL; a value outside the 1753 to 9999
                    ' range of SqlDbType.DateTime fails at execution.
                    If dtModifiedUTCTime.HasValue = False Then
                        comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' No row count is checked; success means only that the server raised no error.
                    comSQL.ExecuteNonQuery()
                End Using ' using comSQL
                ' Skipped on an exception, but the surrounding Using still disposes and closes the
                ' connection.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' The message text is identical to that of the generating overloads, so the exception
            ' alone does not tell which Insert overload failed; the stack in InnerException does.
            Throw New System.ApplicationException("clsDBDescription.Insert: Error inserting record to table ""Description"": " & ex.Message, ex)
        End Try

    End Sub ' Insert


    ' **************************************************************************************************
    '
    ' Insert builds and runs an INSERT SQL statement
    ' The INSERT statement is built on a set of SqlParameters that are built from the
    '   input parameters
    '
    ' **************************************************************************************************
    Public Shared Function Insert( _
                    ByVal scConnection As SqlConnection, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                   ) As Guid

        ' Returned after the command is disposed; the Return is only reached when the insert
        ' raised no error.
        Dim guidDescriptionID As Guid
        Try
            Const strSQL As String = "INSERT INTO [Description] " & _
                                     "([DescriptionID], [DescriptionDescription], [ModifiedUTCTime]) " & _
                                     "VALUES (@DescriptionID, @DescriptionDescription, @ModifiedUTCTime)"

            ' Generated before the command exists, so a failure before execution leaves no trace
            ' other than the discarded Guid.
            guidDescriptionID = System.Guid.NewGuid
            ' Runs on the caller's connection, which must already be open because ExecuteNonQuery
            ' does not open it; the method neither closes nor disposes it, so ownership stays with
            ' the caller. If that connection has a pending local transaction, SqlClient rejects a
            ' command with no Transaction set, and the transaction overload must be used instead.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                comSQL.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID
                If strDescriptionDescription Is Nothing Then
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = strDescriptionDescription
                End If
                If dtModifiedUTCTime.HasValue = False Then
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Because the connection is shared, the insert is visible to later commands on it
                ' at once; with no transaction it is also committed at once.
                comSQL.ExecuteNonQuery()
            End Using ' using comSQL
        Catch ex As Exception
            ' Connection state is left as it was; after this exception the caller still owns the
            ' open connection and decides whether to keep using it.
            Throw New System.ApplicationException("clsDBDescription.Insert: Error inserting record to table ""Description"": " & ex.Message, ex)
        End Try

        ' The caller gets the key only after a successful insert, ready for use on the same
        ' connection.
        Return guidDescriptionID
    End Function ' Insert


    ' **************************************************************************************************
    '
    ' Insert builds and runs an INSERT SQL statement
    ' The INSERT statement is built on a set of SqlParameters that are built from the
    '   input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Insert( _
                    ByVal scConnection As SqlConnection, _
                    ByVal guidDescriptionID As Guid, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                    )

        ' Both the key and the connection come from the caller, so this overload only builds the
        ' parameters and executes.
        Try
            Const strSQL As String = "INSERT INTO [Description] " & _
                                     "([DescriptionID], [DescriptionDescription], [ModifiedUTCTime]) " & _
                                     "VALUES (@DescriptionID, @DescriptionDescription, @ModifiedUTCTime)"

            ' The connection must be open and free of a pending local transaction, as
            ' ExecuteNonQuery neither opens it nor attaches one.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The caller's key is bound as UniqueIdentifier without any check on its value.
                comSQL.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID
                If strDescriptionDescription Is Nothing Then
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = strDescriptionDescription
                End If
                ' Empty dates are written as SQL NULL; set dates are written unchanged.
                If dtModifiedUTCTime.HasValue = False Then
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' The row count is ignored here as in every Insert overload.
                comSQL.ExecuteNonQuery()
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the same message prefix as the other Insert overloads; the connection
            ' is not touched by the error path.
            Throw New System.ApplicationException("clsDBDescription.Insert: Error inserting record to table ""Description"": " & ex.Message, ex)
        End Try

    End Sub ' Insert


    ' **************************************************************************************************
    '
    ' Insert builds and runs an INSERT SQL statement
    ' The INSERT statement is built on a set of SqlParameters that are built from the
    '   input parameters
    '
    ' **************************************************************************************************
    Public Shared Function Insert( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                   ) As Guid

        ' Holds the generated key until the insert inside the caller's transaction has run.
        Dim guidDescriptionID As Guid
        Try
            Const strSQL As String = "INSERT INTO [Description] " & _
                                     "([DescriptionID], [DescriptionDescription], [ModifiedUTCTime]) " & _
                                     "VALUES (@DescriptionID, @DescriptionDescription, @ModifiedUTCTime)"

            ' The key is generated before the command joins the transaction, so a later rollback
            ' by the caller leaves the caller holding a Guid whose row no longer exists.
            guidDescriptionID = System.Guid.NewGuid
            ' The command is enlisted in stTransaction, which must belong to scConnection; the row
            ' becomes permanent only when the caller commits.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                comSQL.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID
                If strDescriptionDescription Is Nothing Then
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = strDescriptionDescription
                End If
                If dtModifiedUTCTime.HasValue = False Then
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Runs inside the transaction, so other sessions may not see the new row until the
                ' caller commits, while later commands in the same transaction do.
                comSQL.ExecuteNonQuery()
            End Using ' using comSQL
        Catch ex As Exception
            ' The transaction is neither committed nor rolled back here; after this exception the
            ' caller must decide what happens to it.
            Throw New System.ApplicationException("clsDBDescription.Insert: Error inserting record to table ""Description"": " & ex.Message, ex)
        End Try

        ' Returned while the transaction is still open; the key is only meaningful for other
        ' callers once the caller commits.
        Return guidDescriptionID
    End Function ' Insert


    ' **************************************************************************************************
    '
    ' Insert builds and runs an INSERT SQL statement
    ' The INSERT statement is built on a set of SqlParameters that are built from the
    '   input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Insert( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ByVal guidDescriptionID As Guid, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                    )

        ' Caller supplies connection, transaction and key, so this overload allows several related
        ' rows with known keys to be written in one transaction.
        Try
            Const strSQL As String = "INSERT INTO [Description] " & _
                                     "([DescriptionID], [DescriptionDescription], [ModifiedUTCTime]) " & _
                                     "VALUES (@DescriptionID, @DescriptionDescription, @ModifiedUTCTime)"

            ' stTransaction must be the active transaction of scConnection; SqlClient refuses a
            ' command whose transaction belongs to another connection or has already finished.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                comSQL.Parameters.Add("@DescriptionID", SqlDbType.UniqueIdentifier).Value = guidDescriptionID
                If strDescriptionDescription Is Nothing Then
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@DescriptionDescription", SqlDbType.NVarChar).Value = strDescriptionDescription
                End If
                ' Empty Nullable becomes SQL NULL, exactly as in the other Insert overloads.
                If dtModifiedUTCTime.HasValue = False Then
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    comSQL.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' The insert stays pending until the caller commits; a rollback removes it.
                comSQL.ExecuteNonQuery()
            End Using ' using comSQL
        Catch ex As Exception
            ' The error path leaves the transaction open and untouched for the caller to roll
            ' back.
            Throw New System.ApplicationException("clsDBDescription.Insert: Error inserting record to table ""Description"": " & ex.Message, ex)
        End Try

    End Sub ' Insert


#End Region

#Region "Update"

    ' **************************************************************************************************
    '
    ' Update builds and runs an UPDATE with the input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Update( _
                    ByVal guidDescriptionID As Guid, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                   )

        Try
            ' Update writes by reading first: this SELECT fetches the target row, the
            ' SqlCommandBuilder below derives an UPDATE from the SELECT's columns, and
            ' DataAdapter.Update sends the changed row. The SELECT must keep returning the key
            ' column, or no UPDATE can be generated.
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Own connection, opened here and disposed at End Using, so the update commits as soon
            ' as dtSQL.Update returns.
            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' AddWithValue infers UniqueIdentifier from the Guid's type, so no SqlDbType
                    ' is given here.
                    comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    ' The adapter's SelectCommand is comSQL; Fill uses it to read and the command
                    ' builder uses it to learn the table and key.
                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        ' SqlCommandBuilder attaches itself to the adapter and generates the
                        ' UPDATE when dtSQL.Update runs; it needs a primary key or unique column
                        ' in the SELECT's result, otherwise generating the UPDATE throws. It must
                        ' stay alive, inside this Using, until dtSQL.Update has run.
                        Using dcSQL As New SqlClient.SqlCommandBuilder(dtSQL)
                            Dim dtData As New DataTable("Description")
                            ' Loads every row matching the key into a new table; only row 0 is
                            ' changed below.
                            dtSQL.Fill(dtData)

                            ' A key that matches no row is treated as an error rather than a
                            ' silent no-op; see the Else branch.
                            If dtData.Rows.Count > 0 Then
                                ' Written with the same value the row was selected by, so the row
                                ' keeps its key.
                                dtData.Rows(0)("DescriptionID") = guidDescriptionID
                                ' Nothing is stored as DBNull so the column becomes SQL NULL; this
                                ' overload always writes both data columns, so there is no way
                                ' here to leave one unchanged.
                                If strDescriptionDescription Is Nothing Then
                                    dtData.Rows(0)("DescriptionDescription") = DBNull.Value
                                Else
                                    dtData.Rows(0)("DescriptionDescription") = strDescriptionDescription
                                End If
                                ' An empty Nullable clears ModifiedUTCTime to NULL rather than
                                ' keeping the stored value.
                                If dtModifiedUTCTime.HasValue = False Then
                                    dtData.Rows(0)("ModifiedUTCTime") = DBNull.Value
                                Else
                                    dtData.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                                End If

                                ' Sends the builder's UPDATE for the modified row; with the
                                ' builder's default ConflictOption its WHERE clause also compares
                                ' the values fetched by Fill, so if another session changed the
                                ' row in between, no row is affected and a DBConcurrencyException
                                ' is raised and wrapped.
                                dtSQL.Update(dtData)
                            Else
                                ' Thrown inside the Try, so the Catch wraps it; the caller sees
                                ' "clsDBDescription.Update: Error updating record in table
                                ' "Description": Record not found in table "Description"."
                                Throw New System.ApplicationException("Record not found in table ""Description"".")
                            End If
                        End Using ' using dcSQL
                    End Using ' using dtSQL
                End Using ' using comSQL
                ' Skipped on an exception; End Using then disposes and closes the connection.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wraps every failure, including the not-found case above and concurrency errors from
            ' dtSQL.Update, with the original kept in InnerException.
            Throw New System.ApplicationException("clsDBDescription.Update: Error updating record in table ""Description"": " & ex.Message, ex)
        End Try
    End Sub ' Update

    ' **************************************************************************************************
    '
    ' Update builds and runs an UPDATE with the input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Update( _
                    ByVal guidDescriptionID As Guid, _
                    ParamArray aspParams() As SqlParameter _
                   )

        ' Partial update: only the columns named by the parameters are changed, every other column
        ' keeps the value read by Fill.
        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Own connection, so this update commits by itself when dtSQL.Update returns.
            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' The row to change is located by guidDescriptionID alone, whatever the
                    ' parameters contain.
                    comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        ' Needed for the same reason as in the first Update overload: it turns the
                        ' edited row into an UPDATE when dtSQL.Update runs.
                        Using dcSQL As New SqlClient.SqlCommandBuilder(dtSQL)
                            Dim dtData As New DataTable("Description")
                            dtSQL.Fill(dtData)

                            If dtData.Rows.Count > 0 Then
                                ' Each parameter names a column by its ParameterName with "@"
                                ' trimmed from both ends, so "@DescriptionDescription" sets column
                                ' DescriptionDescription; only Value is used, and any SqlDbType or
                                ' Size set on the parameter is ignored. A name that is not a
                                ' column makes the DataRow indexer throw, which is wrapped below.
                                ' With no parameters nothing is assigned.
                                For Each spParam As SqlParameter In aspParams
                                    ' A Nothing value becomes DBNull; a value that is already
                                    ' DBNull.Value goes through the Else branch and has the same
                                    ' effect.
                                    If spParam.Value Is Nothing Then
                                        ' Passing "@DescriptionID" here would assign a new key to
                                        ' the row that was located by guidDescriptionID, and the
                                        ' generated UPDATE would write it.
                                        dtData.Rows(0)(spParam.ParameterName.Trim("@"c)) = DBNull.Value
                                    Else
                                        ' Values are assigned as Object and the DataColumn
                                        ' converts them to its own type or rejects them; a string
                                        ' for ModifiedUTCTime that cannot be read as a date raises
                                        ' an ArgumentException, which is wrapped below.
                                        dtData.Rows(0)(spParam.ParameterName.Trim("@"c)) = spParam.Value
                                    End If
                                Next
                                ' Writes the row back through the builder's UPDATE, subject to the
                                ' same concurrency check on the fetched values as the first
                                ' overload.
                                dtSQL.Update(dtData)
                            Else
                                ' As in the other overloads, the Catch turns this into the
                                ' prefixed "Error updating record" message.
                                Throw New System.ApplicationException("Record not found in table ""Description"".")
                            End If
                        End Using ' using dcSQL
                    End Using ' using dtSQL
                End Using ' using comSQL
                ' Skipped on an exception, when End Using closes the connection instead.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' All failures, from a bad column name to a server error, arrive as this single
            ' exception type.
            Throw New System.ApplicationException("clsDBDescription.Update: Error updating record in table ""Description"": " & ex.Message, ex)
        End Try
    End Sub ' Update

    ' **************************************************************************************************
    '
    ' Update builds and runs an UPDATE with the input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Update( _
                    ByVal scConnection As SqlConnection, _
                    ByVal guidDescriptionID As Guid, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                   )

        ' Same read-modify-write update as the first overload, but on the caller's connection,
        ' which it neither disposes nor leaves in a new state.
        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Fill and dtSQL.Update open the connection themselves when it is closed and close it
            ' again afterwards, so this overload works on both an open and a closed connection,
            ' unlike the Insert overloads that call ExecuteNonQuery.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The row is located by the caller's key; a key with no row reaches the Else
                ' branch below.
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    ' Generates the UPDATE from the SELECT's metadata when dtSQL.Update runs, and
                    ' must not be disposed before that.
                    Using dcSQL As New SqlClient.SqlCommandBuilder(dtSQL)
                        Dim dtData As New DataTable("Description")
                        ' Loads the matching row through the caller's connection; an open
                        ' connection with a pending local transaction would make this call fail,
                        ' as the command has no Transaction.
                        dtSQL.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' Same key written back, so the row's key is left as it was.
                            dtData.Rows(0)("DescriptionID") = guidDescriptionID
                            If strDescriptionDescription Is Nothing Then
                                dtData.Rows(0)("DescriptionDescription") = DBNull.Value
                            Else
                                dtData.Rows(0)("DescriptionDescription") = strDescriptionDescription
                            End If
                            If dtModifiedUTCTime.HasValue = False Then
                                dtData.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtData.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' The UPDATE runs on the same caller connection as the SELECT.
                            dtSQL.Update(dtData)
                        Else
                            ' Not-found becomes the wrapped ApplicationException, as in the
                            ' overloads with their own connection.
                            Throw New System.ApplicationException("Record not found in table ""Description"".")
                        End If
                    End Using ' using dcSQL
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' The caller's connection remains the caller's to close after this exception.
            Throw New System.ApplicationException("clsDBDescription.Update: Error updating record in table ""Description"": " & ex.Message, ex)
        End Try
    End Sub ' Update

    ' **************************************************************************************************
    '
    ' Update builds and runs an UPDATE with the input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Update( _
                    ByVal scConnection As SqlConnection, _
                    ByVal guidDescriptionID As Guid, _
                    ParamArray aspParams() As SqlParameter _
                   )

        ' Partial update on the caller's connection: only the columns named by the parameters
        ' change.
        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Works on an open or closed connection, because Fill and Update open and close a
            ' closed one themselves.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    Using dcSQL As New SqlClient.SqlCommandBuilder(dtSQL)
                        Dim dtData As New DataTable("Description")
                        ' Reads the current row so that unnamed columns keep their stored values
                        ' in the UPDATE.
                        dtSQL.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' Column names come from ParameterName with "@" trimmed from both
                            ' ends; an unknown name throws before any UPDATE is sent, so no
                            ' partial change is written.
                            For Each spParam As SqlParameter In aspParams
                                ' Nothing maps to SQL NULL; every other value is handed to the
                                ' DataColumn unchanged.
                                If spParam.Value Is Nothing Then
                                    dtData.Rows(0)(spParam.ParameterName.Trim("@"c)) = DBNull.Value
                                Else
                                    dtData.Rows(0)(spParam.ParameterName.Trim("@"c)) = spParam.Value
                                End If
                            Next
                            ' One UPDATE is sent for the row, covering every column assigned in
                            ' the loop.
                            dtSQL.Update(dtData)
                        Else
                            ' Raised when no row has the key, then wrapped by the Catch.
                            Throw New System.ApplicationException("Record not found in table ""Description"".")
                        End If
                    End Using ' using dcSQL
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Same wrapped message as the other Update overloads.
            Throw New System.ApplicationException("clsDBDescription.Update: Error updating record in table ""Description"": " & ex.Message, ex)
        End Try
    End Sub ' Update

    ' **************************************************************************************************
    '
    ' Update builds and runs an UPDATE with the input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Update( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ByVal guidDescriptionID As Guid, _
                    ByVal strDescriptionDescription As String, _
                    ByVal dtModifiedUTCTime As Nullable(Of DateTime) _
                   )

        ' Full-row update inside the caller's transaction: both data columns are overwritten, with
        ' NULL for Nothing and for an empty date.
        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' The SELECT runs in stTransaction, so it sees the transaction's own uncommitted
            ' changes, such as a row just added through the transaction Insert overload on the
            ' same transaction.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    ' Builds the UPDATE from the SELECT when dtSQL.Update runs; it must stay
                    ' undisposed until then.
                    Using dcSQL As New SqlClient.SqlCommandBuilder(dtSQL)
                        Dim dtData As New DataTable("Description")
                        ' Fill reads the row through the transactional command; the row's locking
                        ' follows the transaction's isolation level, which the caller sets.
                        dtSQL.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' The key is written back unchanged.
                            dtData.Rows(0)("DescriptionID") = guidDescriptionID
                            If strDescriptionDescription Is Nothing Then
                                dtData.Rows(0)("DescriptionDescription") = DBNull.Value
                            Else
                                dtData.Rows(0)("DescriptionDescription") = strDescriptionDescription
                            End If
                            If dtModifiedUTCTime.HasValue = False Then
                                dtData.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtData.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' The change stays pending in the transaction until the caller
                            ' commits.
                            dtSQL.Update(dtData)
                        Else
                            ' Not finding the row does not end the caller's transaction; the
                            ' caller still decides whether to roll back after the wrapped
                            ' exception.
                            Throw New System.ApplicationException("Record not found in table ""Description"".")
                        End If
                    End Using ' using dcSQL
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' The transaction is left open and untouched on every error path.
            Throw New System.ApplicationException("clsDBDescription.Update: Error updating record in table ""Description"": " & ex.Message, ex)
        End Try
    End Sub ' Update

    ' **************************************************************************************************
    '
    ' Update builds and runs an UPDATE with the input parameters
    '
    ' **************************************************************************************************
    Public Shared Sub Update( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ByVal guidDescriptionID As Guid, _
                    ParamArray aspParams() As SqlParameter _
                   )

        ' Partial update inside the caller's transaction: columns not named by a parameter keep
        ' their fetched values.
        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Enlisted in stTransaction, which must be the active transaction of scConnection.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    Using dcSQL As New SqlClient.SqlCommandBuilder(dtSQL)
                        Dim dtData As New DataTable("Description")
                        ' Loads the row as the transaction currently sees it.
                        dtSQL.Fill(dtData)

                        If dtData.Rows.Count > 0 Then
                            ' Each parameter's name, with "@" trimmed, selects the column to
                            ' overwrite; an unknown column name throws before anything is written.
                            For Each spParam As SqlParameter In aspParams
                                If spParam.Value Is Nothing Then
                                    ' A Nothing value clears the column to SQL NULL.
                                    dtData.Rows(0)(spParam.ParameterName.Trim("@"c)) = DBNull.Value
                                Else
                                    dtData.Rows(0)(spParam.ParameterName.Trim("@"c)) = spParam.Value
                                End If
                            Next
                            ' Pending until the caller commits; a rollback undoes it.
                            dtSQL.Update(dtData)
                        Else
                            ' Becomes the wrapped not-found ApplicationException.
                            Throw New System.ApplicationException("Record not found in table ""Description"".")
                        End If
                    End Using ' using dcSQL
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped like every other Update failure, with the transaction left for the caller to
            ' resolve.
            Throw New System.ApplicationException("clsDBDescription.Update: Error updating record in table ""Description"": " & ex.Message, ex)
        End Try
    End Sub ' Update


#End Region

#Region "Get"

    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataRow() As DataRow
        ' Stays Nothing when the table has no rows, so callers must test for Nothing before
        ' reading columns.
        Dim drData As DataRow = Nothing

        Try
            ' No WHERE and no ORDER BY, so the whole table is read and the first row is whichever
            ' one the server returns first, with no fixed order.
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' Own connection, opened for the read and disposed at End Using.
            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        ' The table is loaded in full even though only one row is kept.
                        Using dtData As New DataTable("Description")
                            dtSQL.Fill(dtData)
                            If dtData.Rows.Count > 0 Then
                                ' Only row 0 is kept; the returned row still belongs to dtData and
                                ' can be read through its column names.
                                drData = dtData.Rows(0)
                            End If

                        End Using ' using dtData
                    End Using ' using dtSQL
                End Using ' using comSQL
                ' Skipped on an exception; End Using disposes the connection either way.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Read failures are wrapped with the GetDataRow prefix and the original kept in
            ' InnerException.
            Throw New System.ApplicationException("clsDBDescription.GetDataRow: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Nothing for an empty table, otherwise the first row read.
        Return drData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataRow( _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataRow
        ' Remains Nothing when no row meets the conditions built from the parameters.
        Dim drData As DataRow = Nothing

        Try
            ' Collects one equality condition per parameter; the conditions are combined with AND
            ' below.
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Builds a condition from each parameter's name: "@DescriptionID" gives
                ' "[DescriptionID] = @DescriptionID". Only equality is possible, and a parameter
                ' whose Value is DBNull gives a comparison with NULL, which matches no row under
                ' SQL Server's default ANSI_NULLS setting.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' With no parameters no WHERE is added, so this overload then reads the whole table
            ' like the parameterless one.
            If lstWhere.Count > 0 Then
                ' Example: parameters "@DescriptionID" and "@ModifiedUTCTime" give "... FROM
                ' [Description] WHERE [DescriptionID] = @DescriptionID AND [ModifiedUTCTime] =
                ' @ModifiedUTCTime".
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' The caller's own SqlParameter objects are added to this command, binding the
                    ' names used in the WHERE; SqlClient refuses a parameter already held by
                    ' another command's collection, so each call needs parameter objects that no
                    ' other command holds.
                    comSQL.Parameters.AddRange(aspParams)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        Using dtData As New DataTable("Description")
                            ' Loads every matching row; only the first is returned.
                            dtSQL.Fill(dtData)
                            If dtData.Rows.Count > 0 Then
                                ' Which matching row comes first is up to the server, as no ORDER
                                ' BY is sent.
                                drData = dtData.Rows(0)
                            End If

                        End Using ' using dtData
                    End Using ' using dtSQL
                End Using ' using comSQL
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Also covers a parameter name that does not match a column, which the server reports
            ' as an invalid column when the SELECT runs.
            Throw New System.ApplicationException("clsDBDescription.GetDataRow: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Nothing when no row matched.
        Return drData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataTable() As DataTable
        ' Declared outside the Try so the filled table can be returned after the connection is
        ' disposed.
        Dim dtData As DataTable

        Try
            ' Reads all rows and all three columns, with no filter and no ordering.
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        ' Created outside any Using because the caller receives it; with no rows
                        ' it still carries the columns read from the result set.
                        dtData = New DataTable("Description")
                        ' Fill opens nothing here, as cnSQL is already open; it reads the rows
                        ' into the new table.
                        dtSQL.Fill(dtData)
                    End Using ' using dtSQL
                End Using ' using comSQL
                ' Skipped on an exception, when End Using closes the connection instead.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Read failures are wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataTable: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Returned with every row read, or with no rows when the table is empty.
        Return dtData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataTable( _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataTable
        ' Filled only when the query succeeds; any failure leaves through the Throw in the Catch.
        Dim dtData As DataTable

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Same name-to-column rule as GetDataRow: each name has "@" trimmed for the column
                ' and is used in full as the placeholder.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' No parameters means no WHERE and therefore every row.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' Binds the caller's parameters to the placeholders in the WHERE; parameter
                    ' objects already held by another command's collection are refused.
                    comSQL.Parameters.AddRange(aspParams)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        dtData = New DataTable("Description")
                        ' Loads every row meeting all of the conditions, not just the first.
                        dtSQL.Fill(dtData)
                    End Using ' using dtSQL
                End Using ' using comSQL
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wraps errors from both the WHERE and the read.
            Throw New System.ApplicationException("clsDBDescription.GetDataTable: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' All matching rows, possibly none.
        Return dtData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataSet() As DataSet
        ' Declared outside the Try so the filled DataSet survives disposal of the connection.
        Dim dsData As DataSet

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        ' A DataSet rather than a DataTable; Fill(DataSet) creates one table there
                        ' named "Table", not "Description", so callers read it as Tables(0).
                        dsData = New DataSet
                        ' Reads every row of [Description] into that single table.
                        dtSQL.Fill(dsData)
                    End Using ' using dtSQL
                End Using ' using comSQL
                ' Skipped on an exception, when End Using closes the connection.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataSet: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' A DataSet holding one table, empty when [Description] has no rows.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataSet( _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Builds one equality condition per parameter from its name, as in the other
                ' filtered readers.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' An empty parameter array reads the whole table.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' The caller's parameter objects become this command's parameters.
                    comSQL.Parameters.AddRange(aspParams)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        dsData = New DataSet
                        ' Fill(DataSet) places the result in a new table named "Table".
                        dtSQL.Fill(dsData)
                    End Using ' using dtSQL
                End Using ' using comSQL
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wrapped with the GetDataSet prefix, like the unfiltered overload.
            Throw New System.ApplicationException("clsDBDescription.GetDataSet: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' One table with the matching rows, possibly none.
        Return dsData
    End Function ' _Get

    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetRecord( _
                  ByVal guidDescriptionID As Guid _
                ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            ' Selects by key alone; the result is returned as a DataSet, not as a row.
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' The Guid type gives a UniqueIdentifier parameter.
                    comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        dsData = New DataSet
                        ' With no matching row the DataSet still holds one table, named "Table",
                        ' with no rows, so callers test the row count rather than the table count.
                        dtSQL.Fill(dsData)
                    End Using ' using dtSQL
                End Using ' using comSQL
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBDescription.GetRecord: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Returned even when the key matched nothing.
        Return dsData
    End Function ' _Get

    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetRecord( _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' This overload filters on whatever columns the parameters name, so it can return
                ' any number of rows; with no parameters it returns the whole table, just as
                ' GetDataSet does.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            If lstWhere.Count > 0 Then
                ' Conditions joined with AND, so every named column must match.
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' Adds the caller's parameter objects to this command's collection.
                    comSQL.Parameters.AddRange(aspParams)

                    Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                        dsData = New DataSet
                        ' One table named "Table" receives the matching rows.
                        dtSQL.Fill(dsData)
                    End Using ' using dtSQL
                End Using ' using comSQL
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBDescription.GetRecord: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' A DataSet whose single table may be empty.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataRow( _
                    ByVal scConnection As SqlConnection _
                   ) As DataRow
        ' Stays Nothing when the table is empty.
        Dim drData As DataRow = Nothing

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' Runs on the caller's connection; Fill opens it if it is closed and closes it again
            ' afterwards, so an open or a closed connection both work, and it is never disposed
            ' here.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    ' Loaded in full even though only the first row is kept.
                    Using dtData As New DataTable("Description")
                        dtSQL.Fill(dtData)
                        If dtData.Rows.Count > 0 Then
                            ' First row in server order, with no ORDER BY sent.
                            drData = dtData.Rows(0)
                        End If

                    End Using ' using dtData
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' The caller's connection is left as it was after this exception.
            Throw New System.ApplicationException("clsDBDescription.GetDataRow: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Nothing for an empty table.
        Return drData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataRow( _
                    ByVal scConnection As SqlConnection, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataRow
        ' Stays Nothing when nothing meets the conditions.
        Dim drData As DataRow = Nothing

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Parameter names become columns after trimming "@", and stay as placeholders in
                ' full.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' No parameters means no WHERE.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Caller's connection, opened and closed by Fill only if it is closed.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The caller's parameter objects join this command and must not be held by another
                ' command's collection.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    Using dtData As New DataTable("Description")
                        dtSQL.Fill(dtData)
                        If dtData.Rows.Count > 0 Then
                            ' Only the first matching row is returned.
                            drData = dtData.Rows(0)
                        End If

                    End Using ' using dtData
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataRow prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataRow: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Nothing when no row matched.
        Return drData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataTable( _
                    ByVal scConnection As SqlConnection _
                   ) As DataTable
        ' Declared outside the Try so the table can be returned.
        Dim dtData As DataTable

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' Works on an open or closed caller connection, because Fill opens and closes a closed
            ' one itself.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    ' Created for the caller, with the columns present even when no rows come
                    ' back.
                    dtData = New DataTable("Description")
                    dtSQL.Fill(dtData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataTable prefix; the caller's connection is not disposed.
            Throw New System.ApplicationException("clsDBDescription.GetDataTable: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' All rows of the table.
        Return dtData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataTable( _
                    ByVal scConnection As SqlConnection, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataTable
        ' Filled only on success.
        Dim dtData As DataTable

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Equality conditions built from the parameter names.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' An empty parameter array reads every row.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' Binds the caller's parameters to the WHERE placeholders.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dtData = New DataTable("Description")
                    ' Reads every matching row into the returned table.
                    dtSQL.Fill(dtData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataTable: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' All matching rows, possibly none.
        Return dtData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataSet( _
                    ByVal scConnection As SqlConnection _
                   ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' Caller's connection, left open or closed as it was, because Fill restores a closed
            ' connection after reading.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    ' The result lands in a single table named "Table".
                    dsData = New DataSet
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataSet: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' One table with every row.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataSet( _
                    ByVal scConnection As SqlConnection, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Column name and placeholder taken from each parameter's name.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' No parameters means the whole table.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The caller's parameter objects are added to this command.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' Matching rows go into one table named "Table".
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataSet: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Matching rows, possibly none.
        Return dsData
    End Function ' _Get

    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetRecord( _
                    ByVal scConnection As SqlConnection, _
                    ByVal guidDescriptionID As Guid _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Runs on the caller's connection, which Fill opens itself when it is closed.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The key is bound as UniqueIdentifier, inferred from the Guid.
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' An unknown key gives one empty table rather than an error.
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBDescription.GetRecord: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Returned whether or not the key matched.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetRecord( _
                    ByVal scConnection As SqlConnection, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Filters on whatever columns the parameters name, so several rows can come back.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The caller's parameter objects must not be held by another command's collection.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' Rows go into one table named "Table".
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBDescription.GetRecord: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Matching rows, possibly none.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataRow( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction _
                   ) As DataRow
        ' Stays Nothing when the table is empty.
        Dim drData As DataRow = Nothing

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' The read runs inside stTransaction, so it sees that transaction's uncommitted
            ' inserts, updates and deletes.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    Using dtData As New DataTable("Description")
                        dtSQL.Fill(dtData)
                        If dtData.Rows.Count > 0 Then
                            ' First row in server order; no ORDER BY is sent.
                            drData = dtData.Rows(0)
                        End If

                    End Using ' using dtData
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' The transaction is left untouched after this exception.
            Throw New System.ApplicationException("clsDBDescription.GetDataRow: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Nothing for an empty table.
        Return drData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataRow( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataRow
        ' Stays Nothing when nothing meets the conditions.
        Dim drData As DataRow = Nothing

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Each parameter yields "[Column] = @Column" with the column name taken from the
                ' trimmed parameter name.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Enlisted in stTransaction, which must belong to scConnection.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' The caller's parameter objects bind the WHERE placeholders.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    Using dtData As New DataTable("Description")
                        dtSQL.Fill(dtData)
                        If dtData.Rows.Count > 0 Then
                            ' Only the first matching row is returned.
                            drData = dtData.Rows(0)
                        End If

                    End Using ' using dtData
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataRow prefix; the transaction is left for the caller.
            Throw New System.ApplicationException("clsDBDescription.GetDataRow: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Nothing when no row matched.
        Return drData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataTable( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction _
                   ) As DataTable
        ' Declared outside the Try so the table can be returned.
        Dim dtData As DataTable

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' Reads within the caller's transaction.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dtData = New DataTable("Description")
                    ' Every row the transaction can see is loaded.
                    dtSQL.Fill(dtData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataTable: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' All rows visible to the transaction.
        Return dtData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataTable( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataTable
        ' Filled only on success.
        Dim dtData As DataTable

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Conditions built from the parameter names, combined with AND below.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' An empty parameter array reads every row.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' Binds the caller's parameters.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dtData = New DataTable("Description")
                    ' Loads every matching row.
                    dtSQL.Fill(dtData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataTable: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Matching rows, possibly none.
        Return dtData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataSet( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction _
                   ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description]"

            ' Reads within the caller's transaction.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' The result lands in a single table named "Table".
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataSet: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' One table with every visible row.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetDataSet( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Equality conditions built from the parameter names.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            ' No parameters means the whole table.
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' Binds the caller's parameter objects to the WHERE placeholders.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' Matching rows go into one table named "Table".
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBDescription.GetDataSet: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Matching rows, possibly none.
        Return dsData
    End Function ' _Get

    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetRecord( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ByVal guidDescriptionID As Guid _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Const strSQL As String = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                                     "FROM [Description] WHERE [DescriptionID] = @DescriptionID"

            ' Reads by key inside the caller's transaction, so a row inserted earlier in that
            ' transaction is found.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' The key is bound as UniqueIdentifier.
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' An unknown key yields one empty table.
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBDescription.GetRecord: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Returned whether or not the key matched.
        Return dsData
    End Function ' _Get


    ' **************************************************************************************************
    '
    ' The _Get builds and runs a SELECT statement with the given WHERE clause paramters.
    '
    ' **************************************************************************************************
    Public Shared Function GetRecord( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ParamArray aspParams() As SqlParameter _
                  ) As DataSet
        ' Filled only on success.
        Dim dsData As DataSet

        Try
            Dim lstWhere As New List(Of String)
            Dim strSQL As String

            For Each spParam As SqlParameter In aspParams
                ' Filters on the columns the parameters name.
                lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            strSQL = "SELECT [DescriptionID], [DescriptionDescription], [ModifiedUTCTime] " & _
                     "FROM [Description]"
            If lstWhere.Count > 0 Then
                strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' The caller's parameter objects must not be held by another command's collection.
                comSQL.Parameters.AddRange(aspParams)

                Using dtSQL As New SqlClient.SqlDataAdapter(comSQL)
                    dsData = New DataSet
                    ' Rows go into one table named "Table".
                    dtSQL.Fill(dsData)
                End Using ' using dtSQL
            End Using ' using comSQL
        Catch ex As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBDescription.GetRecord: Error retrieving data from table ""Description"": " & ex.Message, ex)
        End Try

        ' Matching rows, possibly none.
        Return dsData
    End Function ' _Get

#End Region

#Region "Delete"

    ' **************************************************************************************************
    '
    ' Delete builds and runs a DELETE statement
    '
    ' **************************************************************************************************
    Public Shared Sub Delete( _
                  ByVal guidDescriptionID As Guid _
                )

        Try
            ' Deletes by key alone; a key with no row deletes nothing and raises no error.
            Const strSQL As String = "DELETE FROM [Description] WHERE [DescriptionID] = @DescriptionID"
            ' Own connection, so the delete commits as soon as ExecuteNonQuery returns.
            Using cnSQL As New SqlClient.SqlConnection(g_strConnectionString)
                cnSQL.Open()

                Using comSQL As New SqlClient.SqlCommand(strSQL, cnSQL)
                    ' The key is bound as UniqueIdentifier, inferred from the Guid.
                    comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                    ' The affected-row count is discarded, so the caller cannot tell from this
                    ' method whether a row existed; a row still referenced elsewhere may make the
                    ' server refuse the delete, which is wrapped below.
                    comSQL.ExecuteNonQuery()
                End Using ' using comSQL
                ' Skipped on an exception, when End Using closes the connection instead.
                cnSQL.Close()
            End Using ' using cnSQL
        Catch ex As Exception
            ' Wrapped with the Delete prefix and the original kept in InnerException.
            Throw New System.ApplicationException("clsDBDescription.Delete: Error deleting data from table ""Description"": " & ex.Message, ex)
        End Try

    End Sub ' Delete

    ' **************************************************************************************************
    '
    ' Delete builds and runs a DELETE statement
    '
    ' **************************************************************************************************
    Public Shared Sub Delete( _
                    ByVal scConnection As SqlConnection, _
                    ByVal guidDescriptionID As Guid _
                    )

        ' Deletes through the caller's connection, leaving it open afterwards.
        Try
            Const strSQL As String = "DELETE FROM [Description] WHERE [DescriptionID] = @DescriptionID"
            ' The connection must already be open, because ExecuteNonQuery does not open it, and
            ' it must not have a pending local transaction.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection)
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                ' The row count is ignored, as in every Delete overload.
                comSQL.ExecuteNonQuery()
            End Using ' using comSQL
        Catch ex As Exception
            ' The caller's connection is not closed on this error path.
            Throw New System.ApplicationException("clsDBDescription.Delete: Error deleting data from table ""Description"": " & ex.Message, ex)
        End Try

    End Sub ' Delete

    ' **************************************************************************************************
    '
    ' Delete builds and runs a DELETE statement
    '
    ' **************************************************************************************************
    Public Shared Sub Delete( _
                    ByVal scConnection As SqlConnection, _
                    ByVal stTransaction As SqlTransaction, _
                    ByVal guidDescriptionID As Guid _
                    )

        ' Deletes inside the caller's transaction, so the row stays recoverable until commit.
        Try
            Const strSQL As String = "DELETE FROM [Description] WHERE [DescriptionID] = @DescriptionID"
            ' Enlisted in stTransaction, which must be the active transaction of scConnection.
            Using comSQL As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                comSQL.Parameters.AddWithValue("@DescriptionID", guidDescriptionID)

                ' The delete is pending until the caller commits; a rollback restores the row.
                comSQL.ExecuteNonQuery()
            End Using ' using comSQL
        Catch ex As Exception
            ' The transaction is neither committed nor rolled back here.
            Throw New System.ApplicationException("clsDBDescription.Delete: Error deleting data from table ""Description"": " & ex.Message, ex)
        End Try

    End Sub ' Delete

#End Region

#Region "UpdateDescriptionTracking Manual Code"

    ''' <summary>
    ''' Keeps one tracking record per description key: it looks for existing rows through
    ''' clsDBDescription_tracking.GetDataTable and calls that class's Update when any are found,
    ''' otherwise its Insert, passing guidPeerKey and modifiedDate unchanged. There is no Try here,
    ''' so errors from those calls reach the caller as they were thrown, and the lookup and the
    ''' write run as separate calls with no shared transaction.
    ''' </summary>
    Public Shared Sub UpdateDescriptionTracking(ByVal guidID As Guid, _
                                                 ByVal guidPeerKey As Guid, _
                                                 ByVal modifiedDate As Date)

        ' Nothing is recorded for the default GUID.
        Dim dtRes As DataTable
        ' When this test fails the method returns without querying anything.
        If guidID <> Nothing Then
            ' A new SqlParameter is built on each call, so no parameter object is shared with an
            ' earlier command; its name selects the DescriptionID column for the lookup.
            dtRes = clsDBDescription_tracking.GetDataTable(New SqlClient.SqlParameter("@DescriptionID", guidID))

            ' Any count above zero counts as existing, and Update is then called once with the key
            ' regardless of how many rows were found.
            If dtRes.Rows.Count > 0 Then
                ' Receives the same three values as the Insert branch, so the two branches differ
                ' only in whether a row was found.
                clsDBDescription_tracking.Update(guidID, guidPeerKey, modifiedDate)

            Else
                ' Insert new description_tracking record
                clsDBDescription_tracking.Insert(guidID, guidPeerKey, modifiedDate)
            End If
        End If

    End Sub

#End Region


End Class ' clsDBDescription
