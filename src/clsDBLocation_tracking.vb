' Reads and writes rows of the SQL Server table Location_tracking, whose columns are LocationID,
' PeerKey and ModifiedUTCTime, through Shared methods of a single class. Most operations come in
' three connection forms: one that opens and closes its own connection from g_strConnectionString,
' one that runs on a connection the caller supplies, and one that also enlists the command in a
' caller's transaction. Inserts and deletes run a parameterised statement directly. Updates select
' the row by LocationID into a DataTable, change it, and write it back through a SqlDataAdapter
' whose UPDATE comes from a SqlCommandBuilder. Reads fill a DataRow, DataTable or DataSet, and the
' filtered reads and partial updates take SqlParameter objects whose names, stripped of at signs,
' double as column names. Errors raised during the database work reach the caller as an
' ApplicationException naming the method, with the original exception kept as InnerException.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic

''' <summary>
''' All members are Shared and the class declares no fields, so calls share nothing but the database
''' and g_strConnectionString; each method builds its own command, and some also build their own
''' connection.
''' </summary>
Friend NotInheritable Class clsDBLocation_tracking

	''' <summary>
	''' Creates a row with a new LocationID on its own connection and returns that key once the
	''' INSERT has succeeded. If the insert throws, the caller gets the wrapped exception and no
	''' key.
	''' </summary>
	Public Shared Function Insert(ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date)) As Guid

		Dim strQuery As String
		' The same statement text is used by all six Insert overloads. All three columns are
		' always named, so an argument with no value stores NULL explicitly, and a DEFAULT on that
		' column is not applied.
		strQuery = "INSERT INTO [Location_tracking] " & _
				   "([LocationID], [PeerKey], [ModifiedUTCTime]) " & _
				   "VALUES (@LocationID, @PeerKey, @ModifiedUTCTime)"

		' The key is chosen here on the client rather than by the database, so the method can
		' return it without reading anything back after the insert.
		Dim guidLocationID As Guid = Guid.NewGuid
		
				Try
					' The Using disposes the connection even when Open or ExecuteNonQuery throws.
					' The explicit Close further down runs only on the success path.
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strQuery, scConnection)
				
							' Typed as UniqueIdentifier to match the column's Guid key.
							scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
							' A parameter whose Value is Nothing counts as not supplied and makes
							' the command fail, so a Nullable without a value is mapped to
							' DBNull.Value, which SqlClient sends as SQL NULL.
							If Not guidPeerKey.HasValue Then
								scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
							Else
								scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey.Value
							End If
							If Not dtModifiedUTCTime.HasValue Then
								' The ModifiedUTCTime parameter follows the same NULL mapping as
								' PeerKey.
								scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
							Else
								' SqlDbType.DateTime holds only 1753-01-01 through 9999-12-31, so
								' a Date outside that range, such as 0001-01-01, fails when the
								' command runs. The value is also rounded to steps of about 1/300
								' second, so 12:00:00.001 is stored as 12:00:00.000.
								scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime.Value
							End If
				
							' The affected-row count is ignored. A constraint violation, such as a
							' duplicate key, throws instead and is wrapped by the Catch.
							scCommand.ExecuteNonQuery()
						End Using
				
						scConnection.Close()
					End Using
				Catch excError As Exception
					' The Catch wraps any exception, including a failed Open or an out-of-range
					' date, so callers only need to catch ApplicationException. The message puts
					' the method name before the original text, and the original stays in
					' InnerException.
					Throw New ApplicationException("clsDBLocation_tracking.Insert: Error inserting " & _
												   "record to table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		' Reached only when the insert did not throw.
		Return guidLocationID

	End Function

	''' <summary>
	''' Inserts on its own connection, like the key-generating form, but stores the LocationID the
	''' caller passes in. Nothing is returned because the caller already holds the key. Whether a
	''' key that already exists is accepted depends only on the table's constraints, since the
	''' method does not check first.
	''' </summary>
	Public Shared Sub Insert(ByVal guidLocationID As Guid, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date))

		Dim strQuery As String
		strQuery = "INSERT INTO [Location_tracking] " & _
				   "([LocationID], [PeerKey], [ModifiedUTCTime]) " & _
				   "VALUES (@LocationID, @PeerKey, @ModifiedUTCTime)"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
				
						Using scCommand As New SqlCommand(strQuery, scConnection)
				
							' The caller's key is sent unchanged.
							scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
							If Not guidPeerKey.HasValue Then
								scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
							Else
								scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey.Value
							End If
							If Not dtModifiedUTCTime.HasValue Then
								scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
							Else
								scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime.Value
							End If
				
							' A key that already exists fails here if the table enforces
							' uniqueness, and the error reaches the caller through the Catch.
							scCommand.ExecuteNonQuery()
						End Using
				
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Insert: Error inserting " & _
												   "record to table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Generates and returns a new key, but runs on the caller's connection. The connection must
	''' already be open, because ExecuteNonQuery does not open it. The method never opens, closes or
	''' disposes it, so several calls can share one connection. If the connection has a pending
	''' local transaction, SqlClient refuses commands that are not enlisted in it, and the
	''' transaction overload must be used instead.
	''' </summary>
	Public Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date)) As Guid

		Dim strQuery As String
		strQuery = "INSERT INTO [Location_tracking] " & _
				   "([LocationID], [PeerKey], [ModifiedUTCTime]) " & _
				   "VALUES (@LocationID, @PeerKey, @ModifiedUTCTime)"

		Dim guidLocationID As Guid = Guid.NewGuid
		
				Try
		
					' Only the command is disposed here; the connection stays with the caller.
					Using scCommand As New SqlCommand(strQuery, scConnection)
				
						scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
						If Not guidPeerKey.HasValue Then
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey.Value
						End If
						If Not dtModifiedUTCTime.HasValue Then
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime.Value
						End If
				
						' A closed scConnection makes this call throw InvalidOperationException,
						' which is wrapped below.
						scCommand.ExecuteNonQuery()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Insert: Error inserting " & _
												   "record to table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return guidLocationID

	End Function

	''' <summary>
	''' Inserts with a caller-supplied key on the caller's already-open connection, which is left
	''' open afterwards. Nothing is returned.
	''' </summary>
	Public Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal guidLocationID As Guid, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date))

		Dim strQuery As String
		strQuery = "INSERT INTO [Location_tracking] " & _
				   "([LocationID], [PeerKey], [ModifiedUTCTime]) " & _
				   "VALUES (@LocationID, @PeerKey, @ModifiedUTCTime)"

		
				Try
		
					Using scCommand As New SqlCommand(strQuery, scConnection)
				
						scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
						If Not guidPeerKey.HasValue Then
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey.Value
						End If
						If Not dtModifiedUTCTime.HasValue Then
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime.Value
						End If
				
						scCommand.ExecuteNonQuery()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Insert: Error inserting " & _
												   "record to table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Generates a new key and inserts inside stTransaction, so the row is kept or undone with the
	''' caller's commit or rollback. The returned LocationID can therefore name a row that a later
	''' rollback removes. stTransaction must belong to scConnection, or SqlClient rejects the
	''' command when it runs.
	''' </summary>
	Public Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date)) As Guid

		Dim strQuery As String
		strQuery = "INSERT INTO [Location_tracking] " & _
				   "([LocationID], [PeerKey], [ModifiedUTCTime]) " & _
				   "VALUES (@LocationID, @PeerKey, @ModifiedUTCTime)"

		Dim guidLocationID As Guid = Guid.NewGuid
		
				Try
		
					' The third constructor argument sets SqlCommand.Transaction. Passing Nothing
					' here gives the same behaviour as the connection-only overload.
					Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
				
						scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
						If Not guidPeerKey.HasValue Then
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey.Value
						End If
						If Not dtModifiedUTCTime.HasValue Then
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime.Value
						End If
				
						scCommand.ExecuteNonQuery()
					End Using
				Catch excError As Exception
					' This method never rolls back stTransaction itself; after the
					' ApplicationException, the caller decides whether to roll back or continue.
					Throw New ApplicationException("clsDBLocation_tracking.Insert: Error inserting " & _
												   "record to table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return guidLocationID

	End Function

	''' <summary>
	''' Inserts a caller-supplied key on the caller's connection within stTransaction. Nothing is
	''' returned, and commit or rollback are left to the caller.
	''' </summary>
	Public Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidLocationID As Guid, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date))

		Dim strQuery As String
		strQuery = "INSERT INTO [Location_tracking] " & _
				   "([LocationID], [PeerKey], [ModifiedUTCTime]) " & _
				   "VALUES (@LocationID, @PeerKey, @ModifiedUTCTime)"

		
				Try
		
					Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
				
						scCommand.Parameters.Add("@LocationID", SqlDbType.UniqueIdentifier).Value = guidLocationID
						If Not guidPeerKey.HasValue Then
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@PeerKey", SqlDbType.UniqueIdentifier).Value = guidPeerKey.Value
						End If
						If Not dtModifiedUTCTime.HasValue Then
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime.Value
						End If
				
						scCommand.ExecuteNonQuery()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Insert: Error inserting " & _
												   "record to table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Overwrites PeerKey and ModifiedUTCTime of the row with this LocationID; an argument without
	''' a value writes NULL. It works as a read-modify-write round trip: select the row into a
	''' DataTable, change its fields, and let the adapter send an UPDATE. A missing row raises an
	''' exception instead of being silently skipped.
	''' </summary>
	Public Shared Sub Update(ByVal guidLocationID As Guid, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date))

		Dim strSQL As String
		' SqlCommandBuilder derives the UPDATE from this SELECT. That works only for a
		' single-table query that returns the table's primary key or a unique column. The WHERE
		' limits the fill to the target row.
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							' AddWithValue infers the UniqueIdentifier type from the Guid
							' argument.
							scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								' The builder is never called directly. Creating it attaches it to
								' the adapter, which asks it for the UPDATE command during
								' sdaAdapter.Update, so the Update call has to stay inside this
								' Using.
								Using scbCommand As New SqlCommandBuilder(sdaAdapter)
									Dim dtTable As New DataTable("Location_tracking")
									sdaAdapter.Fill(dtTable)
									' Zero rows means no record has this LocationID. Only Rows(0)
									' is edited, so any further rows the SELECT returned would be
									' left as they are.
									If dtTable.Rows.Count > 0 Then
										' The row was selected by this same key, so the stored key
										' keeps the value it was fetched with.
										dtTable.Rows(0)("LocationID") = guidLocationID
										If Not guidPeerKey.HasValue Then
											dtTable.Rows(0)("PeerKey") = DBNull.Value
										Else
											dtTable.Rows(0)("PeerKey") = guidPeerKey.Value
										End If
										If Not dtModifiedUTCTime.HasValue Then
											dtTable.Rows(0)("ModifiedUTCTime") = DBNull.Value
										Else
											dtTable.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime.Value
										End If
										' Sends an UPDATE only for rows changed since Fill. The
										' generated WHERE compares the originally fetched values.
										' If another writer changed the row between the SELECT and
										' this call, no row matches, and a DBConcurrencyException
										' is raised and then wrapped below.
										sdaAdapter.Update(dtTable)
									Else
										' This is thrown inside the Try, so the Catch wraps it
										' again. The caller sees "clsDBLocation_tracking.Update:
										' Error updating record in table "Location_tracking":
										' Record not found in table "Location_tracking"." with
										' this exception as InnerException.
										Throw New ApplicationException("Record not found in table ""Location_tracking"".")
									End If
								End Using
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Update: Error updating " & _
												   "record in table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	Public Shared Sub Update(ByVal guidLocationID As Guid, ByVal ParamArray aspParams() As SqlParameter)

		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								Using scbCommand As New SqlCommandBuilder(sdaAdapter)
									Dim dtTable As New DataTable("Location_tracking")
									sdaAdapter.Fill(dtTable)
									If dtTable.Rows.Count > 0 Then
                                        ' Trim strips at signs from both ends of the name to get
                                        ' the column name, so "@PeerKey" becomes "PeerKey". A name
                                        ' matching none of the three selected columns makes the
                                        ' DataRow indexer throw, which is wrapped below. Only the
                                        ' name and Value of each parameter are read; SqlDbType and
                                        ' Direction play no part.
                                        For Each spParameter As SqlParameter In aspParams
                                            ' A DataRow stores SQL NULL as DBNull.Value, so
                                            ' Nothing is mapped to it. A parameter already holding
                                            ' DBNull.Value takes the Else branch with the same
                                            ' result. A value the column cannot hold makes the
                                            ' assignment throw.
                                            If spParameter.Value Is Nothing Then
                                                dtTable.Rows(0)(spParameter.ParameterName.Trim("@"c)) = DBNull.Value
                                            Else
                                                ' Naming "@LocationID" here rewrites the key column
                                                ' itself, because the row was already found through
                                                ' guidLocationID.
                                                dtTable.Rows(0)(spParameter.ParameterName.Trim("@"c)) = spParameter.Value
                                            End If
                                        Next
                                        ' As in the full form, the generated UPDATE checks the
                                        ' originally fetched values and raises
                                        ' DBConcurrencyException if no row still matches them.
                                        sdaAdapter.Update(dtTable)
									Else
										' This is wrapped by the Catch in the same way as in the
										' full-update form.
										Throw New ApplicationException("Record not found in table ""Location_tracking"".")
									End If
								End Using
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Update: Error updating " & _
												   "record in table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Full update on the caller's connection, which is neither closed nor disposed here.
	''' </summary>
	Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidLocationID As Guid, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date))

		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						' SqlDataAdapter opens a closed connection for Fill and for Update and
						' closes it again afterwards. Unlike the connection-based Insert and
						' Delete forms, which call ExecuteNonQuery, this form therefore also works
						' when scConnection is closed.
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using scbCommand As New SqlCommandBuilder(sdaAdapter)
								Dim dtTable As New DataTable("Location_tracking")
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									dtTable.Rows(0)("LocationID") = guidLocationID
									If Not guidPeerKey.HasValue Then
										dtTable.Rows(0)("PeerKey") = DBNull.Value
									Else
										dtTable.Rows(0)("PeerKey") = guidPeerKey.Value
									End If
									If Not dtModifiedUTCTime.HasValue Then
										dtTable.Rows(0)("ModifiedUTCTime") = DBNull.Value
									Else
										dtTable.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime.Value
									End If
									' Same optimistic check as the self-connecting form: a row
									' changed by someone else since the Fill yields a
									' DBConcurrencyException.
									sdaAdapter.Update(dtTable)
								Else
									Throw New ApplicationException("Record not found in table ""Location_tracking"".")
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Update: Error updating " & _
												   "record in table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Partial update, driven by parameter names as in the self-connecting form, on the caller's
	''' connection.
	''' </summary>
	Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidLocationID As Guid, ByVal ParamArray aspParams() As SqlParameter)

		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using scbCommand As New SqlCommandBuilder(sdaAdapter)
								Dim dtTable As New DataTable("Location_tracking")
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
                                    ' Each parameter name minus its at signs must match a selected
                                    ' column, or the loop throws before anything is sent.
                                    For Each spParameter As SqlParameter In aspParams
                                        If spParameter.Value Is Nothing Then
                                            dtTable.Rows(0)(spParameter.ParameterName.Trim("@"c)) = DBNull.Value
                                        Else
                                            dtTable.Rows(0)(spParameter.ParameterName.Trim("@"c)) = spParameter.Value
                                        End If
                                    Next
                                    sdaAdapter.Update(dtTable)
								Else
									Throw New ApplicationException("Record not found in table ""Location_tracking"".")
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Update: Error updating " & _
												   "record in table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Full update within stTransaction. The SELECT runs inside the transaction, so it can find a
	''' row that the same transaction inserted earlier and has not yet committed.
	''' </summary>
	Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidLocationID As Guid, ByVal guidPeerKey As System.Nullable(Of Guid), ByVal dtModifiedUTCTime As System.Nullable(Of Date))

		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					' stTransaction must belong to scConnection, or SqlClient rejects the command
					' when Fill runs it.
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using scbCommand As New SqlCommandBuilder(sdaAdapter)
								Dim dtTable As New DataTable("Location_tracking")
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									dtTable.Rows(0)("LocationID") = guidLocationID
									If Not guidPeerKey.HasValue Then
										dtTable.Rows(0)("PeerKey") = DBNull.Value
									Else
										dtTable.Rows(0)("PeerKey") = guidPeerKey.Value
									End If
									If Not dtModifiedUTCTime.HasValue Then
										dtTable.Rows(0)("ModifiedUTCTime") = DBNull.Value
									Else
										dtTable.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime.Value
									End If
									sdaAdapter.Update(dtTable)
								Else
									' A row inserted by another uncommitted transaction may not be
									' visible here, depending on isolation level and locks, and is
									' then reported as not found.
									Throw New ApplicationException("Record not found in table ""Location_tracking"".")
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Update: Error updating " & _
												   "record in table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Partial update within stTransaction. Columns are chosen by parameter name as in the other
	''' partial forms.
	''' </summary>
	Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidLocationID As Guid, ByVal ParamArray aspParams() As SqlParameter)

		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using scbCommand As New SqlCommandBuilder(sdaAdapter)
								Dim dtTable As New DataTable("Location_tracking")
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
                                    For Each spParameter As SqlParameter In aspParams
                                        If spParameter.Value Is Nothing Then
                                            dtTable.Rows(0)(spParameter.ParameterName.Trim("@"c)) = DBNull.Value
                                        Else
                                            dtTable.Rows(0)(spParameter.ParameterName.Trim("@"c)) = spParameter.Value
                                        End If
                                    Next
                                    ' Only the fields assigned in the loop mark the row as
                                    ' changed; the caller still has to commit stTransaction.
                                    sdaAdapter.Update(dtTable)
								Else
									Throw New ApplicationException("Record not found in table ""Location_tracking"".")
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Update: Error updating " & _
												   "record in table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Returns the first row of an unfiltered SELECT over the whole table, or Nothing when the
	''' table is empty. The query has no ORDER BY, so SQL Server guarantees no row order and "first"
	''' is whichever row arrives first. The whole table is still read into memory.
	''' </summary>
	Public Shared Function GetDataRow() As DataRow

		Dim drRow As DataRow = Nothing
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								Using dtTable As New DataTable("Location_tracking")
						
									sdaAdapter.Fill(dtTable)
									' An empty result leaves drRow as Nothing, which the caller
									' must check before reading fields.
									If dtTable.Rows.Count > 0 Then
										drRow = dtTable.Rows(0)
									End If
								End Using
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataRow: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return drRow

	End Function

	Public Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As DataRow

		Dim drRow As DataRow = Nothing
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
            ' The bracketed column name is the parameter name with at signs trimmed, and the
            ' untrimmed name serves as the placeholder, so each name must start with an at sign. A
            ' parameter holding DBNull.Value yields a comparison with NULL, which under ANSI null
            ' handling matches no row.
            lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		' Join is the Visual Basic string function. With one entry it adds no AND, and with none
		' this line is skipped.
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							' Adds the caller's SqlParameter objects themselves, so their names
							' line up with the placeholders built above, and their values travel
							' as typed parameters rather than as SQL text.
							scCommand.Parameters.AddRange(aspParams)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								Using dtTable As New DataTable("Location_tracking")
						
									sdaAdapter.Fill(dtTable)
									If dtTable.Rows.Count > 0 Then
										drRow = dtTable.Rows(0)
									End If
								End Using
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataRow: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return drRow

	End Function

	''' <summary>
	''' Returns every row in a new DataTable named Location_tracking, which the caller owns. An
	''' empty table gives a DataTable with the three columns and no rows.
	''' </summary>
	Public Shared Function GetDataTable() As DataTable

		Dim dtTable As DataTable
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								dtTable = New DataTable("Location_tracking")
						
								' The new table has no columns yet, so Fill adds them from the
								' result's schema: LocationID and PeerKey as Guid, and
								' ModifiedUTCTime as DateTime.
								sdaAdapter.Fill(dtTable)
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataTable: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dtTable

	End Function

	''' <summary>
	''' Returns all rows matching the AND-joined equality filter built from aspParams, or the whole
	''' table when none are given.
	''' </summary>
	Public Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As DataTable

		Dim dtTable As DataTable
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
            ' The filter text is built as in the filtered GetDataRow: "@PeerKey" becomes [PeerKey]
            ' = @PeerKey.
            lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							' The placeholders in strSQL get their values only from these
							' parameters, so the filter text and the parameter collection stay in
							' step.
							scCommand.Parameters.AddRange(aspParams)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								dtTable = New DataTable("Location_tracking")
						
								sdaAdapter.Fill(dtTable)
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataTable: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dtTable

	End Function

	''' <summary>
	''' Returns the whole table wrapped in a new DataSet. Fill names the created table "Table", not
	''' Location_tracking, so callers reach it as Tables(0) or Tables("Table").
	''' </summary>
	Public Shared Function GetDataSet() As DataSet

		Dim dsDataSet As DataSet
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								dsDataSet = New DataSet
						
								' A new DataTable is added to the DataSet even when the query
								' returns no rows, so Tables(0) exists and can be empty.
								sdaAdapter.Fill(dsDataSet)
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataSet: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' The filtered read returns a DataSet whose single table is named "Table"; the filter is built
	''' from parameter names as in the other filtered reads.
	''' </summary>
	Public Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As DataSet

		Dim dsDataSet As DataSet
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
			' Each parameter adds one equality test, and the tests are later joined with AND.
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							scCommand.Parameters.AddRange(aspParams)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								dsDataSet = New DataSet
						
								sdaAdapter.Fill(dsDataSet)
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataSet: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Looks up the row with this LocationID and returns it in a DataSet whose table is named
	''' "Table". When no row matches, that table is present but empty, so callers check Rows.Count
	''' rather than testing for Nothing.
	''' </summary>
	Public Shared Function GetRecord(ByVal guidLocationID As Guid) As DataSet

		Dim dsDataSet As DataSet
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							' The lookup uses the key only, so at most the rows with this exact
							' LocationID are returned.
							scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								dsDataSet = New DataSet
						
								sdaAdapter.Fill(dsDataSet)
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetRecord: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Same filtered read as GetDataSet with parameters, returning all matching rows in the
	''' DataSet's "Table" table.
	''' </summary>
	Public Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As DataSet

		Dim dsDataSet As DataSet
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		' Without parameters the query has no WHERE, so the DataSet holds the whole table rather
		' than a single record.
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							scCommand.Parameters.AddRange(aspParams)
							Using sdaAdapter As New SqlDataAdapter(scCommand)
								dsDataSet = New DataSet
						
								sdaAdapter.Fill(dsDataSet)
							End Using
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetRecord: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' First row of the whole table, or Nothing, read on the caller's connection. Fill opens a
	''' closed connection and closes it again, and leaves an already-open connection open.
	''' </summary>
	Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As DataRow

		Dim drRow As DataRow = Nothing
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtTable As New DataTable("Location_tracking")
						
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									drRow = dtTable.Rows(0)
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataRow: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return drRow

	End Function

	''' <summary>
	''' Filtered first row on the caller's connection; the WHERE is built from parameter names as in
	''' the self-connecting form.
	''' </summary>
	Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataRow

		Dim drRow As DataRow = Nothing
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
            lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		' An empty aspParams leaves strSQL unfiltered.
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtTable As New DataTable("Location_tracking")
						
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									drRow = dtTable.Rows(0)
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataRow: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return drRow

	End Function

	''' <summary>
	''' Whole table as a new DataTable, read on the caller's connection, which stays in the state
	''' the caller left it.
	''' </summary>
	Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As DataTable

		Dim dtTable As DataTable
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtTable = New DataTable("Location_tracking")
						
							sdaAdapter.Fill(dtTable)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataTable: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dtTable

	End Function

	''' <summary>
	''' Filtered DataTable on the caller's connection, with all matching rows returned.
	''' </summary>
	Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataTable

		Dim dtTable As DataTable
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
            lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		' Each filter column must be one of the table's columns, or the server rejects the query
		' when Fill runs and the error is wrapped below.
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtTable = New DataTable("Location_tracking")
						
							sdaAdapter.Fill(dtTable)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataTable: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dtTable

	End Function

	''' <summary>
	''' Whole table in a new DataSet, whose table is named "Table", read on the caller's connection.
	''' </summary>
	Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As DataSet

		Dim dsDataSet As DataSet
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataSet: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Filtered DataSet on the caller's connection; the caller's parameter objects are attached to
	''' this command.
	''' </summary>
	Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet

		Dim dsDataSet As DataSet
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataSet: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Key lookup on the caller's connection, returning a DataSet with an empty "Table" when
	''' nothing matches.
	''' </summary>
	Public Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal guidLocationID As Guid) As DataSet

		Dim dsDataSet As DataSet
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetRecord: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Filtered DataSet on the caller's connection; without parameters it returns every row.
	''' </summary>
	Public Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As DataSet

		Dim dsDataSet As DataSet
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetRecord: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' First row of the whole table within stTransaction, so changes this transaction has made but
	''' not yet committed are included. Returns Nothing for an empty table.
	''' </summary>
	Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DataRow

		Dim drRow As DataRow = Nothing
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
		
					' stTransaction must be the transaction pending on scConnection, or SqlClient
					' rejects the command.
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtTable As New DataTable("Location_tracking")
						
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									drRow = dtTable.Rows(0)
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataRow: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return drRow

	End Function

	''' <summary>
	''' Filtered first row within stTransaction; the filter comes from parameter names as in the
	''' other filtered reads.
	''' </summary>
	Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataRow

		Dim drRow As DataRow = Nothing
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
        For Each spParameter As SqlParameter In aspParams
            lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
        Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtTable As New DataTable("Location_tracking")
						
								sdaAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									drRow = dtTable.Rows(0)
								End If
							End Using
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataRow: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return drRow

	End Function

	''' <summary>
	''' Whole table as a new DataTable, read within stTransaction.
	''' </summary>
	Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DataTable

		Dim dtTable As DataTable
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtTable = New DataTable("Location_tracking")
						
							sdaAdapter.Fill(dtTable)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataTable: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dtTable

	End Function

	''' <summary>
	''' Filtered DataTable within stTransaction, built from parameter names as elsewhere.
	''' </summary>
	Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataTable

		Dim dtTable As DataTable
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
		' Declared before the loop here and in the later transaction forms; the loop builds the
		' same filter terms as the inline declarations.
		Dim spParameter As SqlParameter
		For Each spParameter In aspParams
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
		Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtTable = New DataTable("Location_tracking")
						
							sdaAdapter.Fill(dtTable)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataTable: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dtTable

	End Function

	''' <summary>
	''' Whole table in a new DataSet, whose table is named "Table", read within stTransaction.
	''' </summary>
	Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DataSet

		Dim dsDataSet As DataSet
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataSet: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Filtered DataSet within stTransaction. An empty aspParams returns every row the transaction
	''' can see.
	''' </summary>
	Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet

		Dim dsDataSet As DataSet
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
		Dim spParameter As SqlParameter
		For Each spParameter In aspParams
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
		Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetDataSet: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Key lookup within stTransaction, so a row inserted earlier in the same uncommitted
	''' transaction is found.
	''' </summary>
	Public Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidLocationID As Guid) As DataSet

		Dim dsDataSet As DataSet
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetRecord: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Filtered DataSet within stTransaction, with the same parameter-name rules as the other
	''' filtered reads.
	''' </summary>
	Public Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As DataSet

		Dim dsDataSet As DataSet
		Dim lstWhere As New List(Of String)
		Dim strSQL As String
		strSQL = "SELECT [LocationID], [PeerKey], [ModifiedUTCTime] FROM [Location_tracking]"
		
		Dim spParameter As SqlParameter
		For Each spParameter In aspParams
			lstWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
		Next
		
		If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsDataSet = New DataSet
						
							sdaAdapter.Fill(dsDataSet)
						End Using
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.GetRecord: Error retrieving " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

		Return dsDataSet

	End Function

	''' <summary>
	''' Removes the row with this LocationID on its own connection. A key that matches no row is not
	''' an error, since the affected-row count is discarded, so deleting the same key twice succeeds
	''' both times.
	''' </summary>
	Public Shared Sub Delete(ByVal guidLocationID As Guid)

		Dim strSQL As String
		strSQL = "DELETE FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()
		
						Using scCommand As New SqlCommand(strSQL, scConnection)
							scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
							' Deletes every row carrying this LocationID. A foreign key from
							' another table that references this row makes the DELETE fail, and
							' that failure is wrapped below.
							scCommand.ExecuteNonQuery()
						End Using
				  
						scConnection.Close()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Delete: Error deleting " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Deletes by key on the caller's connection. Because ExecuteNonQuery does not open the
	''' connection, a closed scConnection throws InvalidOperationException, which is wrapped as
	''' ApplicationException.
	''' </summary>
	Public Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidLocationID As Guid)

		Dim strSQL As String
		strSQL = "DELETE FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						scCommand.ExecuteNonQuery()
					End Using
				Catch excError As Exception
					Throw New ApplicationException("clsDBLocation_tracking.Delete: Error deleting " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

	''' <summary>
	''' Deletes by key within stTransaction, so a later rollback restores the row. A commit makes
	''' the delete permanent.
	''' </summary>
	Public Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidLocationID As Guid)

		Dim strSQL As String
		strSQL = "DELETE FROM [Location_tracking] " & _
				 "WHERE [LocationID] = @LocationID"

		
				Try
		
					Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						scCommand.Parameters.AddWithValue("@LocationID", guidLocationID)
						scCommand.ExecuteNonQuery()
					End Using
				Catch excError As Exception
					' As with every transaction form, the Catch only wraps the error; the
					' transaction is left for the caller to commit or roll back.
					Throw New ApplicationException("clsDBLocation_tracking.Delete: Error deleting " & _
												   "data from table ""Location_tracking"": " & _
												   excError.Message, excError)
				End Try

	End Sub

End Class
