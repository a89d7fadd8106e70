#Region " Option Statements "
Option Explicit On

#End Region

#Region " Imports "
Imports System.Data.SqlClient
#End Region

''' <summary>
''' Data access for the Location table. Every method comes in up to three forms. The first opens and
''' closes its own connection from g_strConnectionString. The second runs on a connection the caller
''' owns and never closes it. The third also enlists each command in the caller's SqlTransaction.
''' </summary>
Friend NotInheritable Class clsDBLocation

#Region "Insert Methods"

    ''' <summary>
    ''' Inserts a new location on its own connection and returns the key created here. Guid.NewGuid
    ''' is random, not sequential, and the key is known before the INSERT, so it is returned without
    ''' reading it back.
    ''' </summary>
    Public Shared Function Insert(ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?) As Guid

        Try

            ' Get the INSERT SQL statement for the Location table
            Dim strSQL As String = "INSERT INTO [Location] " & _
                    "([LocationID], [LocationDescription], [ModifiedUTCTime]) " & _
                    "VALUES (@LocationID, @LocationDescription, @ModifiedUTCTime)"

            ' Generate the next primary key value
            Dim guidLocationID As Guid = Guid.NewGuid

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Add the parameters
                    scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
                    ' A null description is stored as NULL. An empty string is stored as an empty
                    ' string, not NULL.
                    If strLocationDescription Is Nothing Then
                        scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = strLocationDescription
                    End If
                    ' Stored as SQL Server datetime. Values below that type's range, such as
                    ' Date.MinValue, fail when the command runs, and stored times are rounded to
                    ' steps of about 3 milliseconds.
                    If Not dtModifiedUTCTime.HasValue Then
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' Execute the INSERT sql
                    scCommand.ExecuteNonQuery()

                End Using

                scConnection.Close()

            End Using

            ' Reached only after ExecuteNonQuery succeeds. Any failure leaves through the Catch,
            ' so the returned key always belongs to an inserted row.
            Return guidLocationID

        Catch ex As Exception
            ' Every failure, whether SQL, connection or conversion, leaves as an
            ' ApplicationException whose InnerException holds the original. Callers that need
            ' SqlException details must look there.
            Throw New ApplicationException("clsDBLocation.Insert: Error inserting record to table ""Location"": " & ex.Message, ex)
        End Try

    End Function 'Insert

    ''' <summary>
    ''' Inserts with a key chosen by the caller. A key that already exists makes the INSERT fail,
    ''' and the error comes back wrapped in an ApplicationException.
    ''' </summary>
    Public Shared Sub Insert(ByVal guidLocationID As Guid, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?)

        Try

            ' Get the INSERT SQL statement for the Location table
            Dim strSQL As String = "INSERT INTO [Location] " & _
                    "([LocationID], [LocationDescription], [ModifiedUTCTime]) " & _
                    "VALUES (@LocationID, @LocationDescription, @ModifiedUTCTime)"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Add the parameters
                    scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
                    If strLocationDescription Is Nothing Then
                        scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = strLocationDescription
                    End If
                    If Not dtModifiedUTCTime.HasValue Then
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' Execute the INSERT sql
                    scCommand.ExecuteNonQuery()

                End Using

                scConnection.Close()

            End Using

        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Insert: Error inserting record to table ""Location"": " & ex.Message, ex)
        End Try

    End Sub 'Insert

    ''' <summary>
    ''' ExecuteNonQuery needs scConnection to be open already. It is neither opened nor closed here,
    ''' so its state stays with the caller.
    ''' </summary>
    Public Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?) As Guid

        Try

            ' Get the INSERT SQL statement for the Location table
            Dim strSQL As String = "INSERT INTO [Location] " & _
                    "([LocationID], [LocationDescription], [ModifiedUTCTime]) " & _
                    "VALUES (@LocationID, @LocationDescription, @ModifiedUTCTime)"

            ' Generate the next primary key value
            Dim guidLocationID As Guid = Guid.NewGuid

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
                If strLocationDescription Is Nothing Then
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = strLocationDescription
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Execute the INSERT sql
                scCommand.ExecuteNonQuery()

            End Using

            Return guidLocationID

        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Insert: Error inserting record to table ""Location"": " & ex.Message, ex)
        End Try

    End Function 'Insert

    ''' <summary>
    ''' Caller-keyed insert on the caller's connection, which must already be open.
    ''' </summary>
    Public Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidLocationID As Guid, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?)

        Try

            ' Get the INSERT SQL statement for the Location table
            Dim strSQL As String = "INSERT INTO [Location] " & _
                    "([LocationID], [LocationDescription], [ModifiedUTCTime]) " & _
                    "VALUES (@LocationID, @LocationDescription, @ModifiedUTCTime)"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)

                ' Add the parameters
                scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
                If strLocationDescription Is Nothing Then
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = strLocationDescription
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Execute the INSERT sql
                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Insert: Error inserting record to table ""Location"": " & ex.Message, ex)
        End Try

    End Sub 'Insert

    ''' <summary>
    ''' stTransaction must be the transaction currently pending on scConnection. A different
    ''' transaction, or Nothing while one is pending, makes SqlClient refuse to run the command.
    ''' Commit and rollback belong to the caller.
    ''' </summary>
    Public Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?) As Guid

        Try

            ' Get the INSERT SQL statement for the Location table
            Dim strSQL As String = "INSERT INTO [Location] " & _
                    "([LocationID], [LocationDescription], [ModifiedUTCTime]) " & _
                    "VALUES (@LocationID, @LocationDescription, @ModifiedUTCTime)"

            ' Generate the next primary key value
            Dim guidLocationID As Guid = Guid.NewGuid

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add the parameters
                scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
                If strLocationDescription Is Nothing Then
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = strLocationDescription
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Execute the INSERT sql
                scCommand.ExecuteNonQuery()

            End Using

            Return guidLocationID

        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Insert: Error inserting record to table ""Location"": " & ex.Message, ex)
        End Try

    End Function 'Insert

    ''' <summary>
    ''' Caller-keyed insert enlisted in the caller's transaction. The row is visible to other
    ''' connections only after the caller commits.
    ''' </summary>
    Public Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidLocationID As Guid, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?)

        Try

            ' Get the INSERT SQL statement for the Location table
            Dim strSQL As String = "INSERT INTO [Location] " & _
                    "([LocationID], [LocationDescription], [ModifiedUTCTime]) " & _
                    "VALUES (@LocationID, @LocationDescription, @ModifiedUTCTime)"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                ' Add the parameters
                scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
                If strLocationDescription Is Nothing Then
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@LocationDescription", SqlDbType.NVarChar).Value = strLocationDescription
                End If
                If Not dtModifiedUTCTime.HasValue Then
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Execute the INSERT sql
                scCommand.ExecuteNonQuery()

            End Using

        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Insert: Error inserting record to table ""Location"": " & ex.Message, ex)
        End Try

    End Sub 'Insert

#End Region

#Region "Update Methods"

    ''' <summary>
    ''' Reads the row by key, sets both value columns, then writes back through the adapter. A null
    ''' description or a missing time sets the column to NULL rather than leaving it unchanged. If
    ''' the key matches no row, the method throws.
    ''' </summary>
    Public Shared Sub Update(ByVal guidLocationID As Guid, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?)
        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' SqlCommandBuilder hooks itself to sdaAdapter when it is created and
                        ' writes the UPDATE statement from the SELECT above. It must stay in scope
                        ' until sdaAdapter.Update has run. LocationID must stay in the SELECT
                        ' list, because the builder can only build an UPDATE when the result holds
                        ' a key column.
                        Using scbBuilder As New SqlCommandBuilder(sdaAdapter)

                            Dim dtTable As New DataTable("Location")

                            ' Populate the DataTable
                            sdaAdapter.Fill(dtTable)

                            ' Should only be one row
                            If dtTable.Rows.Count > 0 Then

                                ' Update the value
                                dtTable.Rows(0)("LocationID") = guidLocationID
                                If strLocationDescription Is Nothing Then
                                    dtTable.Rows(0)("LocationDescription") = DBNull.Value
                                Else
                                    dtTable.Rows(0)("LocationDescription") = strLocationDescription
                                End If
                                If Not dtModifiedUTCTime.HasValue Then
                                    dtTable.Rows(0)("ModifiedUTCTime") = DBNull.Value
                                Else
                                    dtTable.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                                End If

                                ' Persist the updated values
                                sdaAdapter.Update(dtTable)

                            Else
                                ' This exception is caught by the Catch of this same method and
                                ' wrapped again. Callers see "clsDBLocation.Update: Error updating
                                ' record ..." followed by this text, not this message on its own.
                                Throw New ApplicationException("Record not found in table ""Location"".")
                            End If

                        End Using
                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Update: Error updating record in table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Update

    ''' <summary>
    ''' Changes only the columns named by the parameters, each with "@" removed. Columns that are
    ''' not named keep the values read from the database. A name that is not a column of the SELECT
    ''' makes the row indexer throw, and the Catch below wraps that error.
    ''' </summary>
    Public Shared Sub Update(ByVal guidLocationID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using scbBuilder As New SqlCommandBuilder(sdaAdapter)

                            Dim dtTable As New DataTable("Location")

                            ' Populate the DataTable
                            sdaAdapter.Fill(dtTable)

                            ' Should only be one row
                            If dtTable.Rows.Count > 0 Then

                                ' Update the value
                                Dim sp As SqlParameter
                                For Each sp In aspParams
                                    If sp.Value Is Nothing Then
                                        ' A parameter Value of Nothing is stored as DBNull, so
                                        ' passing Nothing clears the column.
                                        dtTable.Rows(0)(sp.ParameterName.Trim(New Char() {"@"c})) = DBNull.Value
                                    Else
                                        dtTable.Rows(0)(sp.ParameterName.Trim(New Char() {"@"c})) = sp.Value
                                    End If
                                Next

                                ' Persist the updated values
                                sdaAdapter.Update(dtTable)

                            Else
                                Throw New ApplicationException("Record not found in table ""Location"".")
                            End If

                        End Using
                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Update: Error updating record in table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Update

    ''' <summary>
    ''' Fill and Update open a closed connection themselves and close it again afterwards. This
    ''' overload therefore works whether or not scConnection is already open, and it leaves the
    ''' connection in the state it found it.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidLocationID As Guid, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?)
        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using scbBuilder As New SqlCommandBuilder(sdaAdapter)

                        Dim dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' Should only be one row
                        If dtTable.Rows.Count > 0 Then

                            ' Update the value
                            dtTable.Rows(0)("LocationID") = guidLocationID
                            If strLocationDescription Is Nothing Then
                                dtTable.Rows(0)("LocationDescription") = DBNull.Value
                            Else
                                dtTable.Rows(0)("LocationDescription") = strLocationDescription
                            End If
                            If Not dtModifiedUTCTime.HasValue Then
                                dtTable.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtTable.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' Persist the updated values
                            sdaAdapter.Update(dtTable)

                        Else
                            Throw New ApplicationException("Record not found in table ""Location"".")
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Update: Error updating record in table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Update

    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidLocationID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using scbBuilder As New SqlCommandBuilder(sdaAdapter)

                        Dim dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' Should only be one row
                        If dtTable.Rows.Count > 0 Then

                            ' Update the value
                            Dim sp As SqlParameter
                            For Each sp In aspParams
                                If sp.Value Is Nothing Then
                                    dtTable.Rows(0)(sp.ParameterName.Trim(New Char() {"@"c})) = DBNull.Value
                                Else
                                    dtTable.Rows(0)(sp.ParameterName.Trim(New Char() {"@"c})) = sp.Value
                                End If
                            Next

                            ' Persist the updated values
                            sdaAdapter.Update(dtTable)

                        Else
                            Throw New ApplicationException("Record not found in table ""Location"".")
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Update: Error updating record in table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Update

    ''' <summary>
    ''' Runs the SELECT inside stTransaction. When the connection has a pending transaction,
    ''' SqlClient rejects any command that does not carry it.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidLocationID As Guid, ByVal strLocationDescription As String, ByVal dtModifiedUTCTime As Date?)
        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using scbBuilder As New SqlCommandBuilder(sdaAdapter)

                        Dim dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' Should only be one row
                        If dtTable.Rows.Count > 0 Then

                            ' Update the value
                            dtTable.Rows(0)("LocationID") = guidLocationID
                            If strLocationDescription Is Nothing Then
                                dtTable.Rows(0)("LocationDescription") = DBNull.Value
                            Else
                                dtTable.Rows(0)("LocationDescription") = strLocationDescription
                            End If
                            If Not dtModifiedUTCTime.HasValue Then
                                dtTable.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtTable.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' Persist the updated values
                            sdaAdapter.Update(dtTable)

                        Else
                            Throw New ApplicationException("Record not found in table ""Location"".")
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Update: Error updating record in table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Update

    ''' <summary>
    ''' Same column-by-name update as the parameter-array overload without a transaction, with the
    ''' SELECT enlisted in stTransaction.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidLocationID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    Using scbBuilder As New SqlCommandBuilder(sdaAdapter)

                        Dim dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' Should only be one row
                        If dtTable.Rows.Count > 0 Then

                            ' Update the value
                            Dim sp As SqlParameter
                            For Each sp In aspParams
                                If sp.Value Is Nothing Then
                                    dtTable.Rows(0)(sp.ParameterName.Trim(New Char() {"@"c})) = DBNull.Value
                                Else
                                    dtTable.Rows(0)(sp.ParameterName.Trim(New Char() {"@"c})) = sp.Value
                                End If
                            Next

                            ' Persist the updated values
                            sdaAdapter.Update(dtTable)

                        Else
                            Throw New ApplicationException("Record not found in table ""Location"".")
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Update: Error updating record in table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Update

#End Region

#Region "GetDataRow Methods"

    ''' <summary>
    ''' The SELECT has no WHERE or ORDER BY, so which row comes back as "first" is not defined once
    ''' the table holds more than one row.
    ''' </summary>
    Public Shared Function GetDataRow() As DataRow

        Dim drRow As DataRow = Nothing

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dtTable As New DataTable("Location")

                            ' Populate the DataTable
                            sdaAdapter.Fill(dtTable)

                            ' If we got something, return the first (only) row
                            If dtTable.Rows.Count > 0 Then
                                drRow = dtTable.Rows(0)
                            End If

                        End Using
                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataRow: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        ' Nothing when the table is empty. Callers must test for Nothing before reading columns.
        Return drRow

    End Function 'GetDataRow

    ''' <summary>
    ''' Returns the first row matching all the given parameters, or Nothing when none match. A
    ''' parameter whose value is DBNull produces "column = NULL", which matches no row under default
    ''' ANSI_NULLS settings.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As DataRow

        Dim drRow As DataRow = Nothing

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                ' Each parameter becomes one equality test on the column of the same name. For
                ' example, "@LocationDescription" becomes "[LocationDescription] =
                ' @LocationDescription". Trim removes "@" from both ends, so a parameter name must
                ' be exactly a column name with the "@" added.
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                ' Two parameters @LocationDescription and @LocationID give "WHERE
                ' [LocationDescription] = @LocationDescription AND [LocationID] = @LocationID". An
                ' empty array adds no WHERE clause, so every row is returned.
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' The caller's own SqlParameter objects are attached to this command. A
                ' SqlParameter can belong to only one parameter collection, so pass new instances
                ' on each call rather than reusing them.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Add the paramter array to the command object
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dtTable As New DataTable("Location")

                            ' Populate the DataTable
                            sdaAdapter.Fill(dtTable)

                            ' If we got something, return the first (only) row
                            If dtTable.Rows.Count > 0 Then
                                drRow = dtTable.Rows(0)
                            End If

                        End Using
                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataRow: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return drRow

    End Function 'GetDataRow

#End Region

#Region "GetDataTable Methods"

    ''' <summary>
    ''' dtTable is assigned only inside the Try. Any failure rethrows, so Nothing is never returned.
    ''' </summary>
    Public Shared Function GetDataTable() As DataTable

        Dim dtTable As DataTable

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataTable
                        dtTable = New DataTable("Location")

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dtTable)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function 'GetDataTable

    ''' <summary>
    ''' Returns every row that matches all the given parameters. With none, it returns the whole
    ''' table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim dtTable As DataTable

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Add the paramter array to the command object
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataTable
                        dtTable = New DataTable("Location")

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dtTable)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function 'GetDataTable

#End Region

#Region "GetDataSet Methods"

    ''' <summary>
    ''' Fill(DataSet) names the new table "Table", not "Location". Read it as Tables(0) or
    ''' Tables("Table").
    ''' </summary>
    Public Shared Function GetDataSet() As DataSet

        Dim dsDataSet As DataSet

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataSet
                        dsDataSet = New DataSet

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dsDataSet)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataSet: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetDataSet

    Public Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dsDataSet As DataSet

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Add the paramter array to the command object
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataSet
                        dsDataSet = New DataSet

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dsDataSet)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataSet: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetDataSet

    ''' <summary>
    ''' AddWithValue with a Guid sends a uniqueidentifier parameter. An unknown ID yields an empty
    ''' table, not an error.
    ''' </summary>
    Public Shared Function GetRecord(ByVal guidLocationID As Guid) As DataSet

        Dim dsDataSet As DataSet

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataSet
                        dsDataSet = New DataSet

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dsDataSet)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetRecord: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetRecord

    ''' <summary>
    ''' Same parameter-to-WHERE rules as the filtered GetDataRow.
    ''' </summary>
    Public Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dsDataSet As DataSet

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Add the paramter array to the command object
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataSet
                        dsDataSet = New DataSet

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dsDataSet)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetRecord: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetRecord

#End Region

#Region "GetDataRow Methods"

    ''' <summary>
    ''' Fill opens a closed connection and closes it again afterwards, so scConnection may be open
    ''' or closed here.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection) As DataRow

        Dim drRow As DataRow = Nothing

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' If we got something, return the first (only) row
                        If dtTable.Rows.Count > 0 Then
                            drRow = dtTable.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataRow: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return drRow

    End Function 'GetDataRow

    ''' <summary>
    ''' Filtered form of the row lookup on the caller's connection. It returns Nothing when no row
    ''' matches.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataRow

        Dim drRow As DataRow = Nothing

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Add the paramter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' If we got something, return the first (only) row
                        If dtTable.Rows.Count > 0 Then
                            drRow = dtTable.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataRow: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return drRow

    End Function 'GetDataRow

#End Region

#Region "GetDataTable Methods"

    ''' <summary>
    ''' Fill opens a closed scConnection for the read and then restores its original state.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection) As DataTable

        Dim dtTable As DataTable

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataTable
                    dtTable = New DataTable("Location")

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dtTable)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function 'GetDataTable

    ''' <summary>
    ''' Filtered read on the caller's connection. An empty parameter array returns the whole table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim dtTable As DataTable

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Add the parameter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataTable
                    dtTable = New DataTable("Location")

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dtTable)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function 'GetDataTable

#End Region

#Region "GetDataSet Methods"

    ''' <summary>
    ''' As with the other DataSet reads, the filled table is named "Table".
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection) As DataSet

        Dim dsDataSet As DataSet

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataSet: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetDataSet

    ''' <summary>
    ''' Filtered DataSet read on the caller's connection. The table inside is named "Table".
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dsDataSet As DataSet

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Add the parameter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataSet: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetDataSet

    ''' <summary>
    ''' Returns a DataSet whose table has no rows when the ID is not found. No exception is raised
    ''' for a missing ID.
    ''' </summary>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidLocationID As Guid) As DataSet

        Dim dsDataSet As DataSet

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetRecord: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetRecord

    ''' <summary>
    ''' The parameters are joined with AND, as in the other filtered reads.
    ''' </summary>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dsDataSet As DataSet

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                ' Add the paramter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetRecord: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetRecord

#End Region

#Region "GetDataRow Methods"

    ''' <summary>
    ''' Reads inside stTransaction, so rows written earlier in that transaction but not yet
    ''' committed are visible here.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataRow

        Dim drRow As DataRow = Nothing

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' If we got something, return the first (only) row
                        If dtTable.Rows.Count > 0 Then
                            drRow = dtTable.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataRow: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return drRow

    End Function 'GetDataRow

    ''' <summary>
    ''' Filtered row lookup inside the caller's transaction. It returns Nothing when no row matches.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataRow

        Dim drRow As DataRow = Nothing

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Add the paramter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    Using dtTable As New DataTable("Location")

                        ' Populate the DataTable
                        sdaAdapter.Fill(dtTable)

                        ' If we got something, return the first (only) row
                        If dtTable.Rows.Count > 0 Then
                            drRow = dtTable.Rows(0)
                        End If

                    End Using
                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataRow: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return drRow

    End Function 'GetDataRow

#End Region

#Region "GetDataTable Methods"

    ''' <summary>
    ''' Whole-table read inside the caller's transaction.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataTable

        Dim dtTable As DataTable

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataTable
                    dtTable = New DataTable("Location")

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dtTable)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function 'GetDataTable

    ''' <summary>
    ''' Filtered table read inside the caller's transaction.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable

        Dim dtTable As DataTable

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Add the parameter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataTable
                    dtTable = New DataTable("Location")

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dtTable)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function 'GetDataTable

#End Region

#Region "GetDataSet Methods"

    ''' <summary>
    ''' Whole-table DataSet read inside the caller's transaction. The table is named "Table".
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As DataSet

        Dim dsDataSet As DataSet

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataSet: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetDataSet

    ''' <summary>
    ''' Filtered DataSet read inside the caller's transaction.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dsDataSet As DataSet

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Add the parameter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataSet: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetDataSet

    ''' <summary>
    ''' Single-ID read inside the caller's transaction. It returns an empty table when the ID is
    ''' missing.
    ''' </summary>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidLocationID As Guid) As DataSet

        Dim dsDataSet As DataSet

        Try
            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location] " & _
                "WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetRecord: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetRecord

    ''' <summary>
    ''' Filtered record read inside the caller's transaction.
    ''' </summary>
    Public Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet

        Dim dsDataSet As DataSet

        Try
            Dim lstWhereParams As New List(Of String)

            ' Get the SELECT SQL statement for the Location table
            Dim strSQL As String = "SELECT [LocationID], [LocationDescription], [ModifiedUTCTime] " & _
                "FROM [Location]"

            ' Loop through the SqlParameter array and build the
            ' "field = @paramName" string for the WHERE clause
            Dim sp As SqlParameter
            For Each sp In aspParams
                lstWhereParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
            Next

            ' Add the WHERE clause to the sql string
            If lstWhereParams.Count > 0 Then
                strSQL &= " WHERE " & Join(lstWhereParams.ToArray, " AND ")
            End If

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                ' Add the paramter array to the command object
                scCommand.Parameters.AddRange(aspParams)

                Using sdaAdapter As New SqlDataAdapter(scCommand)

                    ' Create the new DataSet
                    dsDataSet = New DataSet

                    ' Populate the DataTable from the database
                    sdaAdapter.Fill(dsDataSet)

                End Using
            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetRecord: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dsDataSet

    End Function 'GetRecord

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' Deleting an ID that does not exist affects no rows and raises no error.
    ''' </summary>
    Public Shared Sub Delete(ByVal guidLocationID As Guid)
        Try
            ' Get the DELETE SQL statement for the Location table
            Dim strSQL As String = "DELETE FROM [Location] WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                    ' Atempt to delete the row from the database
                    scCommand.ExecuteNonQuery()
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Delete: Error deleting data from table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Delete

    ''' <summary>
    ''' ExecuteNonQuery needs scConnection to be open. It is left open afterwards.
    ''' </summary>
    Public Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidLocationID As Guid)
        Try
            ' Get the DELETE SQL statement for the Location table
            Dim strSQL As String = "DELETE FROM [Location] WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                ' Atempt to delete the row from the database
                scCommand.ExecuteNonQuery()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Delete: Error deleting data from table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Delete

    ''' <summary>
    ''' The delete takes effect only when the caller commits stTransaction, and it is undone on
    ''' rollback.
    ''' </summary>
    Public Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidLocationID As Guid)
        Try
            ' Get the DELETE SQL statement for the Location table
            Dim strSQL As String = "DELETE FROM [Location] WHERE [LocationID] = @LocationID"

            ' Create the database objects
            Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)

                ' Atempt to delete the row from the database
                scCommand.ExecuteNonQuery()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.Delete: Error deleting data from table ""Location"": " & ex.Message, ex)
        End Try
    End Sub 'Delete

#End Region

#Region "Non-Generated Methods"

    ''' <summary>
    ''' Adds a location only when no row has exactly this description, using the filtered
    ''' GetDataTable on its own connection. The lookup and the insert run on separate connections
    ''' with no transaction around them.
    ''' </summary>
    Public Shared Sub AddLocation(ByVal strLocation As String, ByVal guidPeerKey As Guid)

        Try
            ' The description match is exact equality, so it follows the column's collation for
            ' case and trailing spaces.
            Dim dtLocation As DataTable = GetDataTable(New SqlParameter("@LocationDescription", strLocation))
            If dtLocation.Rows.Count = 0 Then
                ' The new row gets the current UTC time as ModifiedUTCTime.
                Dim guidLocationID As Guid = clsDBLocation.Insert(strLocation, Date.UtcNow)
            End If
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.AddLocation: Error saving data to table ""Location"": " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the tracking row for a location. It updates the row when one already exists for
    ''' guidID and inserts one otherwise.
    ''' </summary>
    Public Shared Sub UpdateLocationTracking(ByVal guidID As Guid, ByVal guidPeerKey As Guid, ByVal modifiedDate As DateTime)

        ' In Visual Basic, Nothing for a Guid is Guid.Empty, so an empty ID is skipped without any
        ' write or error.
        If guidID <> Nothing Then
            Dim dt As DataTable = clsDBLocation_tracking.GetDataTable(New SqlParameter("@LocationID", guidID))
            If dt.Rows.Count > 0 Then
                clsDBLocation_tracking.Update(guidID, guidPeerKey, modifiedDate)
            Else
                clsDBLocation_tracking.Insert(guidID, guidPeerKey, modifiedDate)
            End If
        End If

    End Sub

    ''' <summary>
    ''' strSql has no As clause, so it is typed Object. The text runs exactly as given on a new
    ''' connection, and the result table is named "Location" whatever the query reads.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal strSql) As DataTable

        Dim dtTable As DataTable

        Try
            ' Create the database objects
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New SqlCommand(strSql, scConnection)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the new DataTable
                        dtTable = New DataTable("Location")

                        ' Populate the DataTable from the database
                        sdaAdapter.Fill(dtTable)

                    End Using
                End Using

                scConnection.Close()

            End Using
        Catch ex As Exception
            Throw New ApplicationException("clsDBLocation.GetDataTable: Error retrieving data from table ""Location"": " & ex.Message, ex)
        End Try

        Return dtTable

    End Function
#End Region

End Class
