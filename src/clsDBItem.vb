' Provides Shared ADO.NET access to the Item table in SQL Server: insert, update, read and delete.
' Each operation comes in three forms. The first opens and disposes its own connection from
' g_strConnectionString. The second uses a SqlConnection the caller owns and never closes. The
' third also enlists every command in the caller's SqlTransaction. Inserts bind all eighteen
' columns as typed parameters, turning Nothing into DBNull. Updates load the row into a DataTable,
' change it, and let a SqlCommandBuilder write it back. The CRUD methods rethrow any failure as an
' ApplicationException naming the method, with the original error as InnerException.
Imports system.data.SqlClient
Imports system.IO

''' <summary>
''' The class has no fields, so calls share nothing but the database itself and can run
''' independently of each other. NotInheritable and Friend keep it sealed and visible only inside
''' this assembly. The only outside values it reads are the connection string g_strConnectionString
''' and the tracking class used at the end.
''' </summary>
Friend NotInheritable Class clsDBItem

#Region "clsDBItem.Insert() Methods"

    ''' <summary>
    ''' Inserts a record into the Item table.
    ''' </summary>
    Public Shared Function Insert(ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date)) As System.Guid
        ' This overload makes the key itself and opens and closes its own connection, so the
        ' insert commits on its own. To group it with other writes, use the overloads that take a
        ' connection or a transaction.
        Dim strSQL As String
        ' Anything that fails below is caught and rewrapped: opening the connection, binding a
        ' value or running the INSERT. The new key is returned only after ExecuteNonQuery has
        ' finished without error.
        Try
            ' Every @name in the VALUES list must get a matching Parameters.Add below; if one is
            ' missing, the server rejects the statement. The column list is explicit, so the
            ' physical column order of the table does not matter.
            strSQL = "INSERT INTO [Item] ([ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime]) VALUES (@ItemID, @ItemSize, @ItemLength, @ItemNoOfLegs, @ItemWWL, @ItemLocationID, @ItemCertificateNo, @ItemLastTagged, @ItemisRepaired, @ItemisOutOfService, @ItemInitials, @ItemBarcode, @ItemSerialNo, @ItemLastScanned, @ItemDescriptionID, @ItemNo, @ItemCertFileName, @ModifiedUTCTime)"

            ' The key is made on the client instead of by the database, so it is known before the
            ' INSERT runs and can be returned without reading it back. NewGuid values are random,
            ' so separate calls do not need to coordinate.
            Dim guidItemID As Guid = Guid.NewGuid()

            ' Using disposes the connection on every exit, including the exception path where the
            ' explicit Close further down is skipped.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' The connection must be open before ExecuteNonQuery. A bad connection string or
                ' an unreachable server fails here and reaches the caller as the wrapped
                ' ApplicationException.
                cnDB.Open()

                ' The SQL text is the fixed string above. Caller input reaches the server only as
                ' parameter values, never as part of the statement text.
                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)

                    'Setup the parameters and execute the query.
                    cmdDB.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                    ' Every column is bound with the same null-aware pattern. SqlClient treats a
                    ' parameter whose Value is Nothing as not supplied, and the server rejects the
                    ' statement, so Nothing becomes DBNull.Value and is stored as SQL NULL. An
                    ' empty string is not Nothing and is stored as an empty NVARCHAR, not NULL.
                    If strItemSize Is Nothing Then
                        cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        ' NVarChar is added without a size, so SqlClient takes the parameter size
                        ' from the length of each string value.
                        cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = strItemSize
                    End If
                    If strItemLength Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = strItemLength
                    End If
                    ' Measures such as ItemNoOfLegs and ItemLength travel as text, not numbers.
                    ' The database gets exactly the caller's string, including any units or
                    ' formatting in it.
                    If strItemNoOfLegs Is Nothing Then
                        cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = strItemNoOfLegs
                    End If
                    If strItemWWL Is Nothing Then
                        cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = strItemWWL
                    End If
                    ' For a Nullable(Of Guid), Is Nothing is true when it holds no value.
                    ' Assigning the Nullable in the Else branch boxes the Guid inside it, so the
                    ' parameter receives a plain Guid.
                    If guidItemLocationID Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = guidItemLocationID
                    End If
                    If strItemCertificateNo Is Nothing Then
                        cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = strItemCertificateNo
                    End If
                    ' ItemLastTagged is a string parameter, not a date, so no date conversion or
                    ' validation happens for it here.
                    If strItemLastTagged Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = strItemLastTagged
                    End If
                    ' Bit parameters take the Boolean directly: True is stored as 1 and False as
                    ' 0. A Nullable with no value becomes NULL, so the column can hold three
                    ' distinct states.
                    If blnItemisRepaired Is Nothing Then
                        cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = blnItemisRepaired
                    End If
                    If blnItemisOutOfService Is Nothing Then
                        cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = blnItemisOutOfService
                    End If
                    If strItemInitials Is Nothing Then
                        cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = strItemInitials
                    End If
                    ' Barcode and serial number go in as given. This method does not look for an
                    ' existing row with the same barcode, so duplicates are blocked only if the
                    ' table itself has a constraint on that column.
                    If strItemBarcode Is Nothing Then
                        cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = strItemBarcode
                    End If
                    If strItemSerialNo Is Nothing Then
                        cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = strItemSerialNo
                    End If
                    ' SqlDbType.DateTime has a smaller range and coarser precision than the .NET
                    ' Date type. A value outside its range raises an overflow error when the
                    ' command runs, and fractional seconds are rounded to steps of about three
                    ' milliseconds.
                    If dtItemLastScanned Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = dtItemLastScanned
                    End If
                    If guidItemDescriptionID Is Nothing Then
                        cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = guidItemDescriptionID
                    End If
                    If strItemNo Is Nothing Then
                        cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = strItemNo
                    End If
                    ' Only the file name string is stored; no file is opened, read or written by
                    ' this method.
                    If strItemCertFileName Is Nothing Then
                        cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = strItemCertFileName
                    End If
                    ' ModifiedUTCTime is written exactly as passed. Nothing here converts it to
                    ' UTC or fills in the current time, so the caller must supply the value to
                    ' store, or NULL results.
                    If dtModifiedUTCTime Is Nothing Then
                        cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' Runs the single INSERT and ignores the returned row count. Any constraint
                    ' the table enforces, such as a unique or foreign key, raises a SqlException
                    ' here, and the Catch wraps it.
                    cmdDB.ExecuteNonQuery()

                End Using

                ' Close comes before Using disposes the same connection. Closing and then
                ' disposing is allowed, and disposing alone would also close it.
                cnDB.Close()

            End Using

            'Return the new primary key to the calling method.
            Return guidItemID

        Catch err As Exception
            ' The original exception is kept as InnerException, so a caller that needs the
            ' SqlException number has to unwrap it. The message is the fixed prefix naming
            ' clsDBItem.Insert and table Item, followed by the original message.
            Throw New System.ApplicationException("clsDBItem.Insert: Error inserting record to table ""Item"": " & err.Message, err)
        End Try
    End Function


    ''' <summary>
    ''' Inserts a record into the Item table.
    ''' </summary>
    Public Shared Sub Insert(ByVal guidItemID As System.Guid, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date))
        ' Same as the key-generating overload, except that the caller chooses ItemID. This lets
        ' the row take a key that is already known elsewhere. Inserting an ID that already exists
        ' fails if the table enforces uniqueness on ItemID.
        Dim strSQL As String
        ' Nothing is returned, so success shows only as the absence of an exception.
        Try

            ' This statement must stay in step with the other three INSERT strings in this region.
            ' A column added to one and not the others would make the overloads store different
            ' data.
            strSQL = "INSERT INTO [Item] ([ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime]) VALUES (@ItemID, @ItemSize, @ItemLength, @ItemNoOfLegs, @ItemWWL, @ItemLocationID, @ItemCertificateNo, @ItemLastTagged, @ItemisRepaired, @ItemisOutOfService, @ItemInitials, @ItemBarcode, @ItemSerialNo, @ItemLastScanned, @ItemDescriptionID, @ItemNo, @ItemCertFileName, @ModifiedUTCTime)"

            ' A fresh connection is opened for each call, so this insert commits by itself and
            ' cannot be rolled back together with other work.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                cnDB.Open()

                ' guidItemID is a value-type Guid with no null check, so ItemID always gets a real
                ' value, while each of the other seventeen columns may be NULL.
                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)

                    'Setup the parameters and execute the query.
                    cmdDB.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                    ' Whichever branch runs, each If/Else pair adds its parameter exactly once, so
                    ' the command always carries all eighteen values that the VALUES clause names.
                    If strItemSize Is Nothing Then
                        cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = strItemSize
                    End If
                    If strItemLength Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = strItemLength
                    End If
                    If strItemNoOfLegs Is Nothing Then
                        cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = strItemNoOfLegs
                    End If
                    If strItemWWL Is Nothing Then
                        cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = strItemWWL
                    End If
                    ' A location ID of Nothing stores NULL. This code does not check whether a
                    ' given ID exists anywhere else.
                    If guidItemLocationID Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = guidItemLocationID
                    End If
                    If strItemCertificateNo Is Nothing Then
                        cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = strItemCertificateNo
                    End If
                    If strItemLastTagged Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = strItemLastTagged
                    End If
                    ' The Nullable Booleans separate "not recorded" (NULL) from False. A caller
                    ' that passes False explicitly stores 0.
                    If blnItemisRepaired Is Nothing Then
                        cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = blnItemisRepaired
                    End If
                    If blnItemisOutOfService Is Nothing Then
                        cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = blnItemisOutOfService
                    End If
                    If strItemInitials Is Nothing Then
                        cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = strItemInitials
                    End If
                    If strItemBarcode Is Nothing Then
                        cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = strItemBarcode
                    End If
                    If strItemSerialNo Is Nothing Then
                        cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = strItemSerialNo
                    End If
                    ' The Kind of the Date is not used by the DateTime parameter, so local and UTC
                    ' values are stored as the same clock reading. The caller must decide which
                    ' one it passes.
                    If dtItemLastScanned Is Nothing Then
                        cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = dtItemLastScanned
                    End If
                    If guidItemDescriptionID Is Nothing Then
                        cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = guidItemDescriptionID
                    End If
                    If strItemNo Is Nothing Then
                        cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = strItemNo
                    End If
                    If strItemCertFileName Is Nothing Then
                        cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = strItemCertFileName
                    End If
                    If dtModifiedUTCTime Is Nothing Then
                        cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                    End If

                    ' Runs without reading the row back; the caller already has the key it passed
                    ' in.
                    cmdDB.ExecuteNonQuery()

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' Failures from opening the connection and from the INSERT share this message prefix,
            ' so the text alone does not show which step failed; the inner exception does.
            Throw New System.ApplicationException("clsDBItem.Insert: Error inserting record to table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Inserts a record into the Item table.
    ''' </summary>
    Public Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date)) As System.Guid
        ' Uses a connection the caller owns. It must already be open, because ExecuteNonQuery does
        ' not open it. It is neither closed nor disposed here, so one connection can serve many
        ' calls.
        Dim strSQL As String
        Try
            ' Same statement as the other INSERT overloads; only the way the connection is
            ' obtained differs.
            strSQL = "INSERT INTO [Item] ([ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime]) VALUES (@ItemID, @ItemSize, @ItemLength, @ItemNoOfLegs, @ItemWWL, @ItemLocationID, @ItemCertificateNo, @ItemLastTagged, @ItemisRepaired, @ItemisOutOfService, @ItemInitials, @ItemBarcode, @ItemSerialNo, @ItemLastScanned, @ItemDescriptionID, @ItemNo, @ItemCertFileName, @ModifiedUTCTime)"

            ' As in the first overload, the key is made on the client and returned only after the
            ' insert has run.
            Dim guidItemID As Guid = Guid.NewGuid()

            ' The command gets no transaction. If the caller has begun a SqlTransaction on this
            ' connection, SqlClient refuses to run the command; use the overload that takes the
            ' transaction instead.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                'Setup the parameters and execute the query.
                cmdDB.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                ' String arguments are not trimmed or validated. Whitespace-only or over-long
                ' values reach the database as given, and only the column definition decides
                ' whether they are accepted.
                If strItemSize Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = strItemSize
                End If
                If strItemLength Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = strItemLength
                End If
                If strItemNoOfLegs Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = strItemNoOfLegs
                End If
                If strItemWWL Is Nothing Then
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = strItemWWL
                End If
                If guidItemLocationID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = guidItemLocationID
                End If
                If strItemCertificateNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = strItemCertificateNo
                End If
                If strItemLastTagged Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = strItemLastTagged
                End If
                ' ItemisRepaired and ItemisOutOfService are bound independently. Nothing in this
                ' method forbids both being True or both NULL.
                If blnItemisRepaired Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = blnItemisRepaired
                End If
                If blnItemisOutOfService Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = blnItemisOutOfService
                End If
                If strItemInitials Is Nothing Then
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = strItemInitials
                End If
                If strItemBarcode Is Nothing Then
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = strItemBarcode
                End If
                If strItemSerialNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = strItemSerialNo
                End If
                ' A Date outside the SQL DateTime range is accepted here without complaint and
                ' fails only at ExecuteNonQuery.
                If dtItemLastScanned Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = dtItemLastScanned
                End If
                If guidItemDescriptionID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = guidItemDescriptionID
                End If
                If strItemNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = strItemNo
                End If
                If strItemCertFileName Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = strItemCertFileName
                End If
                If dtModifiedUTCTime Is Nothing Then
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' With no transaction attached, the row is committed as soon as this statement
                ' completes.
                cmdDB.ExecuteNonQuery()

            End Using

            'Return the new primary key to the calling method.
            Return guidItemID

        Catch err As Exception
            ' The caller's connection stays open after a failure too, so closing it remains the
            ' caller's job.
            Throw New System.ApplicationException("clsDBItem.Insert: Error inserting record to table ""Item"": " & err.Message, err)
        End Try
    End Function


    ''' <summary>
    ''' Inserts a record into the Item table.
    ''' </summary>
    Public Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal guidItemID As System.Guid, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date))
        ' Combines an open connection the caller owns with a key the caller chooses. Nothing is
        ' returned, and the connection is left open.
        Dim strSQL As String
        Try

            strSQL = "INSERT INTO [Item] ([ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime]) VALUES (@ItemID, @ItemSize, @ItemLength, @ItemNoOfLegs, @ItemWWL, @ItemLocationID, @ItemCertificateNo, @ItemLastTagged, @ItemisRepaired, @ItemisOutOfService, @ItemInitials, @ItemBarcode, @ItemSerialNo, @ItemLastScanned, @ItemDescriptionID, @ItemNo, @ItemCertFileName, @ModifiedUTCTime)"

            ' With no transaction argument, this command commits on its own, so each call is its
            ' own unit of work.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                'Setup the parameters and execute the query.
                cmdDB.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                ' These binding blocks repeat those of the other overloads. A change to one
                ' column's type or null handling has to be made in all six INSERT methods to keep
                ' them consistent.
                If strItemSize Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = strItemSize
                End If
                If strItemLength Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = strItemLength
                End If
                If strItemNoOfLegs Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = strItemNoOfLegs
                End If
                If strItemWWL Is Nothing Then
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = strItemWWL
                End If
                If guidItemLocationID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = guidItemLocationID
                End If
                If strItemCertificateNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = strItemCertificateNo
                End If
                If strItemLastTagged Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = strItemLastTagged
                End If
                If blnItemisRepaired Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = blnItemisRepaired
                End If
                If blnItemisOutOfService Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = blnItemisOutOfService
                End If
                If strItemInitials Is Nothing Then
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = strItemInitials
                End If
                If strItemBarcode Is Nothing Then
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = strItemBarcode
                End If
                If strItemSerialNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = strItemSerialNo
                End If
                If dtItemLastScanned Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = dtItemLastScanned
                End If
                If guidItemDescriptionID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = guidItemDescriptionID
                End If
                If strItemNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = strItemNo
                End If
                If strItemCertFileName Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = strItemCertFileName
                End If
                If dtModifiedUTCTime Is Nothing Then
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' A duplicate ItemID or any other constraint failure surfaces here as a
                ' SqlException and is wrapped below.
                cmdDB.ExecuteNonQuery()

            End Using

        Catch err As Exception
            ' The wrapped exception keeps the original as InnerException. The caller's connection
            ' is left as it was.
            Throw New System.ApplicationException("clsDBItem.Insert: Error inserting record to table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Inserts a record into the Item table.
    ''' </summary>
    Public Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date)) As System.Guid
        ' Enlists the INSERT in the caller's transaction. The row becomes permanent only when the
        ' caller commits and disappears on rollback, so the returned key refers to a pending row
        ' until then.
        Dim strSQL As String
        Try
            strSQL = "INSERT INTO [Item] ([ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime]) VALUES (@ItemID, @ItemSize, @ItemLength, @ItemNoOfLegs, @ItemWWL, @ItemLocationID, @ItemCertificateNo, @ItemLastTagged, @ItemisRepaired, @ItemisOutOfService, @ItemInitials, @ItemBarcode, @ItemSerialNo, @ItemLastScanned, @ItemDescriptionID, @ItemNo, @ItemCertFileName, @ModifiedUTCTime)"

            ' The key comes from NewGuid. A retry after a rollback makes a new key unless the
            ' caller uses the overload that accepts one.
            Dim guidItemID As Guid = Guid.NewGuid()

            ' The transaction must belong to scConnection, or SqlClient throws when the command
            ' runs. Passing Nothing for stTransaction works only while no transaction is pending
            ' on that connection.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                'Setup the parameters and execute the query.
                cmdDB.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                ' Inside a transaction, Nothing still becomes NULL. Parameter binding is the same
                ' as in the non-transactional overloads.
                If strItemSize Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = strItemSize
                End If
                If strItemLength Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = strItemLength
                End If
                If strItemNoOfLegs Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = strItemNoOfLegs
                End If
                If strItemWWL Is Nothing Then
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = strItemWWL
                End If
                If guidItemLocationID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = guidItemLocationID
                End If
                If strItemCertificateNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = strItemCertificateNo
                End If
                If strItemLastTagged Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = strItemLastTagged
                End If
                If blnItemisRepaired Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = blnItemisRepaired
                End If
                If blnItemisOutOfService Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = blnItemisOutOfService
                End If
                If strItemInitials Is Nothing Then
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = strItemInitials
                End If
                If strItemBarcode Is Nothing Then
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = strItemBarcode
                End If
                If strItemSerialNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = strItemSerialNo
                End If
                If dtItemLastScanned Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = dtItemLastScanned
                End If
                If guidItemDescriptionID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = guidItemDescriptionID
                End If
                If strItemNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = strItemNo
                End If
                If strItemCertFileName Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = strItemCertFileName
                End If
                If dtModifiedUTCTime Is Nothing Then
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Runs inside stTransaction. Locks taken by this INSERT are held until the caller
                ' commits or rolls back, so other sessions may wait on the new row in the
                ' meantime.
                cmdDB.ExecuteNonQuery()

            End Using

            'Return the new primary key to the calling method.
            Return guidItemID

        Catch err As Exception
            ' The transaction is neither committed nor rolled back here. After this exception the
            ' caller must end it.
            Throw New System.ApplicationException("clsDBItem.Insert: Error inserting record to table ""Item"": " & err.Message, err)
        End Try
    End Function


    ''' <summary>
    ''' Inserts a record into the Item table.
    ''' </summary>
    Public Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidItemID As System.Guid, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date))
        ' Transactional variant with a key the caller chooses, so the same known key can be
        ' written to several tables within one transaction.
        Dim strSQL As String
        Try

            strSQL = "INSERT INTO [Item] ([ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime]) VALUES (@ItemID, @ItemSize, @ItemLength, @ItemNoOfLegs, @ItemWWL, @ItemLocationID, @ItemCertificateNo, @ItemLastTagged, @ItemisRepaired, @ItemisOutOfService, @ItemInitials, @ItemBarcode, @ItemSerialNo, @ItemLastScanned, @ItemDescriptionID, @ItemNo, @ItemCertFileName, @ModifiedUTCTime)"

            ' The command joins stTransaction, so this INSERT sees, and is seen by, earlier
            ' uncommitted work in the same transaction.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                'Setup the parameters and execute the query.
                cmdDB.Parameters.Add("@ItemID", SqlDbType.UniqueIdentifier).Value = guidItemID
                ' Binding matches the other INSERT overloads one for one; each column receives
                ' either its value or DBNull.
                If strItemSize Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSize", SqlDbType.NVarChar).Value = strItemSize
                End If
                If strItemLength Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLength", SqlDbType.NVarChar).Value = strItemLength
                End If
                If strItemNoOfLegs Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNoOfLegs", SqlDbType.NVarChar).Value = strItemNoOfLegs
                End If
                If strItemWWL Is Nothing Then
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemWWL", SqlDbType.NVarChar).Value = strItemWWL
                End If
                If guidItemLocationID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLocationID", SqlDbType.UniqueIdentifier).Value = guidItemLocationID
                End If
                If strItemCertificateNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertificateNo", SqlDbType.NVarChar).Value = strItemCertificateNo
                End If
                If strItemLastTagged Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastTagged", SqlDbType.NVarChar).Value = strItemLastTagged
                End If
                If blnItemisRepaired Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisRepaired", SqlDbType.Bit).Value = blnItemisRepaired
                End If
                If blnItemisOutOfService Is Nothing Then
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemisOutOfService", SqlDbType.Bit).Value = blnItemisOutOfService
                End If
                If strItemInitials Is Nothing Then
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemInitials", SqlDbType.NVarChar).Value = strItemInitials
                End If
                If strItemBarcode Is Nothing Then
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemBarcode", SqlDbType.NVarChar).Value = strItemBarcode
                End If
                If strItemSerialNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemSerialNo", SqlDbType.NVarChar).Value = strItemSerialNo
                End If
                If dtItemLastScanned Is Nothing Then
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemLastScanned", SqlDbType.DateTime).Value = dtItemLastScanned
                End If
                If guidItemDescriptionID Is Nothing Then
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemDescriptionID", SqlDbType.UniqueIdentifier).Value = guidItemDescriptionID
                End If
                If strItemNo Is Nothing Then
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemNo", SqlDbType.NVarChar).Value = strItemNo
                End If
                If strItemCertFileName Is Nothing Then
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ItemCertFileName", SqlDbType.NVarChar).Value = strItemCertFileName
                End If
                If dtModifiedUTCTime Is Nothing Then
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = DBNull.Value
                Else
                    cmdDB.Parameters.Add("@ModifiedUTCTime", SqlDbType.DateTime).Value = dtModifiedUTCTime
                End If

                ' Nothing here commits; the row stays pending until the caller ends the
                ' transaction.
                cmdDB.ExecuteNonQuery()

            End Using

        Catch err As Exception
            ' Wrapping does not affect the transaction, which stays open for the caller to roll
            ' back or commit.
            Throw New System.ApplicationException("clsDBItem.Insert: Error inserting record to table ""Item"": " & err.Message, err)
        End Try
    End Sub

#End Region

#Region "clsDBItem.Update() Methods"
    ''' <summary>
    ''' Updates a record in the Item table.
    ''' </summary>
    Public Shared Sub Update(ByVal guidItemID As System.Guid, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date))
        ' Replaces every column of an existing row with the passed values, so an argument of
        ' Nothing clears that column to NULL instead of leaving it unchanged. For partial changes,
        ' use the SqlParameter overloads. The method reads the row, changes it in memory, then
        ' writes it back, which takes two round trips.
        Dim strSQL As String
        Try
            ' The SELECT fetches the row and also defines the columns the command builder puts
            ' into the UPDATE it generates. The builder needs key information in this result to
            ' produce an UPDATE at all.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' The connection is opened explicitly, so the read and the write below use one
                ' open connection; it is closed after both.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' AddWithValue infers UniqueIdentifier from the Guid, so the lookup compares
                    ' ItemID exactly.
                    cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                    ' The adapter's SelectCommand is the lookup above. The SqlCommandBuilder
                    ' created next attaches to this adapter and generates the UPDATE statement
                    ' when daDB.Update runs. If the result has no key column information, Update
                    ' throws instead.
                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'We we need a way to update the record.
                        Using cmdBuilder As New SqlClient.SqlCommandBuilder(daDB)

                            'Fill the Datatable with the database record.
                            Dim dtDB As New DataTable("Item")

                            ' Fill loads the matching row with RowState Unchanged and keeps the
                            ' fetched values as its originals. The generated UPDATE uses those
                            ' originals to find the row again.
                            daDB.Fill(dtDB)

                            'If the record exists then lets update it.
                            If dtDB.Rows.Count > 0 Then

                                'Setup the parameters and the run the update.
                                dtDB.Rows(0)("ItemID") = guidItemID
                                ' Assigning fields marks the row Modified, which is what makes
                                ' daDB.Update send an UPDATE. ItemID is first set to the same key
                                ' it was looked up by, so the key itself does not change.
                                If strItemSize Is Nothing Then
                                    dtDB.Rows(0)("ItemSize") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemSize") = strItemSize
                                End If
                                If strItemLength Is Nothing Then
                                    dtDB.Rows(0)("ItemLength") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemLength") = strItemLength
                                End If
                                If strItemNoOfLegs Is Nothing Then
                                    dtDB.Rows(0)("ItemNoOfLegs") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemNoOfLegs") = strItemNoOfLegs
                                End If
                                If strItemWWL Is Nothing Then
                                    dtDB.Rows(0)("ItemWWL") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemWWL") = strItemWWL
                                End If
                                ' DBNull.Value is how a DataRow holds SQL NULL, so Nothing
                                ' arguments are turned into it before the assignment.
                                If guidItemLocationID Is Nothing Then
                                    dtDB.Rows(0)("ItemLocationID") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemLocationID") = guidItemLocationID
                                End If
                                If strItemCertificateNo Is Nothing Then
                                    dtDB.Rows(0)("ItemCertificateNo") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemCertificateNo") = strItemCertificateNo
                                End If
                                If strItemLastTagged Is Nothing Then
                                    dtDB.Rows(0)("ItemLastTagged") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemLastTagged") = strItemLastTagged
                                End If
                                ' The Boolean column takes the boxed Boolean. A Nullable with no
                                ' value goes in as DBNull and is written as NULL.
                                If blnItemisRepaired Is Nothing Then
                                    dtDB.Rows(0)("ItemisRepaired") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemisRepaired") = blnItemisRepaired
                                End If
                                If blnItemisOutOfService Is Nothing Then
                                    dtDB.Rows(0)("ItemisOutOfService") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemisOutOfService") = blnItemisOutOfService
                                End If
                                If strItemInitials Is Nothing Then
                                    dtDB.Rows(0)("ItemInitials") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemInitials") = strItemInitials
                                End If
                                If strItemBarcode Is Nothing Then
                                    dtDB.Rows(0)("ItemBarcode") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemBarcode") = strItemBarcode
                                End If
                                If strItemSerialNo Is Nothing Then
                                    dtDB.Rows(0)("ItemSerialNo") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemSerialNo") = strItemSerialNo
                                End If
                                ' The DataRow accepts any .NET Date. A value outside the SQL
                                ' DateTime range is rejected only when daDB.Update sends it.
                                If dtItemLastScanned Is Nothing Then
                                    dtDB.Rows(0)("ItemLastScanned") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemLastScanned") = dtItemLastScanned
                                End If
                                If guidItemDescriptionID Is Nothing Then
                                    dtDB.Rows(0)("ItemDescriptionID") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemDescriptionID") = guidItemDescriptionID
                                End If
                                If strItemNo Is Nothing Then
                                    dtDB.Rows(0)("ItemNo") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemNo") = strItemNo
                                End If
                                If strItemCertFileName Is Nothing Then
                                    dtDB.Rows(0)("ItemCertFileName") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ItemCertFileName") = strItemCertFileName
                                End If
                                ' The caller's modification time overwrites the stored one; no
                                ' timestamp is set automatically.
                                If dtModifiedUTCTime Is Nothing Then
                                    dtDB.Rows(0)("ModifiedUTCTime") = DBNull.Value
                                Else
                                    dtDB.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                                End If

                                ' The builder's default generated UPDATE compares the original
                                ' values read by Fill in its WHERE clause. If another session
                                ' changed the row in between, no row matches and Update raises
                                ' DBConcurrencyException, which is wrapped below.
                                daDB.Update(dtDB)

                            Else
                                'The record was not found so throw an error.
                                Throw New System.ApplicationException("Record not found in table ""Item"".")
                            End If

                        End Using

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' The not-found ApplicationException thrown inside the Try is caught here as well.
            ' Callers therefore receive it wrapped: the message starts with the clsDBItem.Update
            ' prefix and ends with the not-found text, and the original is the InnerException.
            Throw New System.ApplicationException("clsDBItem.Update: Error updating record in table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the Item table.
    ''' </summary>
    Public Shared Sub Update(ByVal guidItemID As Guid, ByVal ParamArray aspParams As SqlParameter())
        ' Changes only the columns named by the supplied parameters and leaves every other column
        ' as fetched, so it is the partial-update counterpart of the typed overload. Each
        ' parameter name, with its at signs removed, must equal a column in the SELECT list, and
        ' its Value is the new value. The names are used only to index the DataRow, never to build
        ' SQL.
        Dim strSQL As String
        Try
            ' Same lookup as the typed Update; this column list limits which names the parameters
            ' may use.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' One explicitly opened connection serves both the read and the write.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' The row is chosen by guidItemID. A parameter named @ItemID in aspParams
                    ' would instead change the key column of the fetched row, and the UPDATE would
                    ' then store that new key.
                    cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                    ' Adapter and builder work as in the typed Update; only columns that Fill
                    ' loaded can be written back.
                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'We we need a way to update the record.
                        Using cmdBuilder As New SqlClient.SqlCommandBuilder(daDB)

                            'Fill the Datatable with the database record.
                            Dim dtDB As New DataTable("Item")

                            ' Fill returns zero rows when the ID is absent, and the check below
                            ' turns that into an error instead of a silent no-op.
                            daDB.Fill(dtDB)

                            'If the record exists then lets update it.
                            If dtDB.Rows.Count > 0 Then
                                'Loop through the parameter array and assign the new values to the record.
                                For Each spParam As SqlParameter In aspParams
                                    ' Trim removes at signs from both ends, so @ItemBarcode
                                    ' indexes the column ItemBarcode. A name that matches no
                                    ' column makes the DataRow indexer throw, and that is wrapped
                                    ' as an update error. Nothing is stored as NULL, DBNull.Value
                                    ' passes through, and if a name appears twice the later value
                                    ' wins.
                                    If spParam.Value Is Nothing Then
                                        dtDB.Rows(0)(spParam.ParameterName.Trim("@"c)) = System.DBNull.Value
                                    Else
                                        dtDB.Rows(0)(spParam.ParameterName.Trim("@"c)) = spParam.Value
                                    End If
                                Next spParam

                                'Run the update against the datatable.
                                daDB.Update(dtDB)

                            Else
                                'The record was not found so throw an error.
                                Throw New System.ApplicationException("Record not found in table ""Item"".")
                            End If

                        End Using

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' With an empty parameter array no field is assigned and the row stays Unchanged, so
            ' daDB.Update sends no statement. A missing ID still raises the not-found error.
            Throw New System.ApplicationException("clsDBItem.Update: Error updating record in table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the Item table.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidItemID As System.Guid, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date))
        ' Typed full-row update on a connection the caller owns. The connection may be open or
        ' closed: Fill and the adapter's Update each open a closed connection for their own work
        ' and close it again, and they leave an open one open.
        Dim strSQL As String
        Try
            ' Lookup identical to the other Update overloads.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                ' With no transaction on this command, the call fails if the caller has a pending
                ' transaction on scConnection; use the transactional overload in that case.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                ' The adapter reads through cmdDB, and the write goes through the command the
                ' builder derives from it.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'We we need a way to update the record.
                    Using cmdBuilder As New SqlClient.SqlCommandBuilder(daDB)

                        'Fill the Datatable with the database record.
                        Dim dtDB As New DataTable("Item")

                        ' A missing ID leaves the DataTable empty and leads to the not-found
                        ' branch.
                        daDB.Fill(dtDB)

                        'If the record exists then lets update it.
                        If dtDB.Rows.Count > 0 Then

                            'Setup the parameters and the run the update.
                            dtDB.Rows(0)("ItemID") = guidItemID
                            ' All eighteen fields are assigned whether or not they differ from the
                            ' stored values, so any change a concurrent writer made to a column is
                            ' replaced by the caller's value, or rejected by the concurrency
                            ' check.
                            If strItemSize Is Nothing Then
                                dtDB.Rows(0)("ItemSize") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemSize") = strItemSize
                            End If
                            If strItemLength Is Nothing Then
                                dtDB.Rows(0)("ItemLength") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLength") = strItemLength
                            End If
                            If strItemNoOfLegs Is Nothing Then
                                dtDB.Rows(0)("ItemNoOfLegs") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemNoOfLegs") = strItemNoOfLegs
                            End If
                            If strItemWWL Is Nothing Then
                                dtDB.Rows(0)("ItemWWL") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemWWL") = strItemWWL
                            End If
                            ' Each column name used as an indexer must match a column returned by
                            ' the SELECT, or the DataRow indexer throws before any SQL runs.
                            If guidItemLocationID Is Nothing Then
                                dtDB.Rows(0)("ItemLocationID") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLocationID") = guidItemLocationID
                            End If
                            If strItemCertificateNo Is Nothing Then
                                dtDB.Rows(0)("ItemCertificateNo") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemCertificateNo") = strItemCertificateNo
                            End If
                            If strItemLastTagged Is Nothing Then
                                dtDB.Rows(0)("ItemLastTagged") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLastTagged") = strItemLastTagged
                            End If
                            If blnItemisRepaired Is Nothing Then
                                dtDB.Rows(0)("ItemisRepaired") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemisRepaired") = blnItemisRepaired
                            End If
                            If blnItemisOutOfService Is Nothing Then
                                dtDB.Rows(0)("ItemisOutOfService") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemisOutOfService") = blnItemisOutOfService
                            End If
                            If strItemInitials Is Nothing Then
                                dtDB.Rows(0)("ItemInitials") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemInitials") = strItemInitials
                            End If
                            If strItemBarcode Is Nothing Then
                                dtDB.Rows(0)("ItemBarcode") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemBarcode") = strItemBarcode
                            End If
                            If strItemSerialNo Is Nothing Then
                                dtDB.Rows(0)("ItemSerialNo") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemSerialNo") = strItemSerialNo
                            End If
                            If dtItemLastScanned Is Nothing Then
                                dtDB.Rows(0)("ItemLastScanned") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLastScanned") = dtItemLastScanned
                            End If
                            If guidItemDescriptionID Is Nothing Then
                                dtDB.Rows(0)("ItemDescriptionID") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemDescriptionID") = guidItemDescriptionID
                            End If
                            If strItemNo Is Nothing Then
                                dtDB.Rows(0)("ItemNo") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemNo") = strItemNo
                            End If
                            If strItemCertFileName Is Nothing Then
                                dtDB.Rows(0)("ItemCertFileName") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemCertFileName") = strItemCertFileName
                            End If
                            If dtModifiedUTCTime Is Nothing Then
                                dtDB.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' Sends one UPDATE for the modified row over scConnection. No
                            ' transaction is involved, so it is committed at once.
                            daDB.Update(dtDB)

                        Else
                            'The record was not found so throw an error.
                            Throw New System.ApplicationException("Record not found in table ""Item"".")
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' After a failure scConnection is not closed here; its open or closed state is
            ' whatever it was before the call.
            Throw New System.ApplicationException("clsDBItem.Update: Error updating record in table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the Item table.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidItemID As Guid, ByVal ParamArray aspParams As SqlParameter())
        ' Partial update on a connection the caller owns. It combines the parameter-name rules of
        ' the first ParamArray overload with the connection handling of the typed overload above.
        Dim strSQL As String
        Try
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                ' guidItemID alone selects the row; aspParams never filter, they only supply new
                ' values.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'We we need a way to update the record.
                    Using cmdBuilder As New SqlClient.SqlCommandBuilder(daDB)

                        'Fill the Datatable with the database record.
                        Dim dtDB As New DataTable("Item")

                        ' Loads the single row whose fields the loop below overwrites.
                        daDB.Fill(dtDB)

                        'If the record exists then lets update it.
                        If dtDB.Rows.Count > 0 Then
                            'Loop through the parameter array and assign the new values to the record.
                            For Each spParam As SqlParameter In aspParams
                                ' Example: parameters @ItemNo = "A12" and @ItemCertFileName with
                                ' Value Nothing set ItemNo to A12 and ItemCertFileName to NULL.
                                ' The other sixteen columns keep the values Fill read, and the
                                ' generated UPDATE compares their originals.
                                If spParam.Value Is Nothing Then
                                    dtDB.Rows(0)(spParam.ParameterName.Trim("@"c)) = System.DBNull.Value
                                Else
                                    dtDB.Rows(0)(spParam.ParameterName.Trim("@"c)) = spParam.Value
                                End If
                            Next spParam

                            'Run the update against the datatable.
                            daDB.Update(dtDB)

                        Else
                            'The record was not found so throw an error.
                            Throw New System.ApplicationException("Record not found in table ""Item"".")
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' Errors from an unknown column name, a concurrency conflict or the not-found check
            ' all arrive with this same prefix.
            Throw New System.ApplicationException("clsDBItem.Update: Error updating record in table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the Item table.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidItemID As System.Guid, ByVal strItemSize As String, ByVal strItemLength As String, ByVal strItemNoOfLegs As String, ByVal strItemWWL As String, ByVal guidItemLocationID As System.Nullable(Of System.Guid), ByVal strItemCertificateNo As String, ByVal strItemLastTagged As String, ByVal blnItemisRepaired As System.Nullable(Of Boolean), ByVal blnItemisOutOfService As System.Nullable(Of Boolean), ByVal strItemInitials As String, ByVal strItemBarcode As String, ByVal strItemSerialNo As String, ByVal dtItemLastScanned As System.Nullable(Of Date), ByVal guidItemDescriptionID As System.Nullable(Of System.Guid), ByVal strItemNo As String, ByVal strItemCertFileName As String, ByVal dtModifiedUTCTime As System.Nullable(Of Date))
        ' Typed full-row update inside the caller's transaction. The read and the write both run
        ' in stTransaction, so the read sees the transaction's own uncommitted changes, and the
        ' update becomes permanent only on commit.
        Dim strSQL As String
        Try
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                ' The lookup command carries stTransaction, so a row inserted earlier in the same
                ' uncommitted transaction is found here.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'We we need a way to update the record.
                    Using cmdBuilder As New SqlClient.SqlCommandBuilder(daDB)

                        'Fill the Datatable with the database record.
                        Dim dtDB As New DataTable("Item")

                        ' Fills the table from within the transaction; an empty result still means
                        ' not found, even if another session has an uncommitted row with this ID.
                        daDB.Fill(dtDB)

                        'If the record exists then lets update it.
                        If dtDB.Rows.Count > 0 Then

                            'Setup the parameters and the run the update.
                            dtDB.Rows(0)("ItemID") = guidItemID
                            ' Field assignments are the same as in the non-transactional typed
                            ' overloads; every column is overwritten.
                            If strItemSize Is Nothing Then
                                dtDB.Rows(0)("ItemSize") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemSize") = strItemSize
                            End If
                            If strItemLength Is Nothing Then
                                dtDB.Rows(0)("ItemLength") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLength") = strItemLength
                            End If
                            If strItemNoOfLegs Is Nothing Then
                                dtDB.Rows(0)("ItemNoOfLegs") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemNoOfLegs") = strItemNoOfLegs
                            End If
                            If strItemWWL Is Nothing Then
                                dtDB.Rows(0)("ItemWWL") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemWWL") = strItemWWL
                            End If
                            If guidItemLocationID Is Nothing Then
                                dtDB.Rows(0)("ItemLocationID") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLocationID") = guidItemLocationID
                            End If
                            If strItemCertificateNo Is Nothing Then
                                dtDB.Rows(0)("ItemCertificateNo") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemCertificateNo") = strItemCertificateNo
                            End If
                            If strItemLastTagged Is Nothing Then
                                dtDB.Rows(0)("ItemLastTagged") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLastTagged") = strItemLastTagged
                            End If
                            If blnItemisRepaired Is Nothing Then
                                dtDB.Rows(0)("ItemisRepaired") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemisRepaired") = blnItemisRepaired
                            End If
                            If blnItemisOutOfService Is Nothing Then
                                dtDB.Rows(0)("ItemisOutOfService") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemisOutOfService") = blnItemisOutOfService
                            End If
                            If strItemInitials Is Nothing Then
                                dtDB.Rows(0)("ItemInitials") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemInitials") = strItemInitials
                            End If
                            If strItemBarcode Is Nothing Then
                                dtDB.Rows(0)("ItemBarcode") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemBarcode") = strItemBarcode
                            End If
                            If strItemSerialNo Is Nothing Then
                                dtDB.Rows(0)("ItemSerialNo") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemSerialNo") = strItemSerialNo
                            End If
                            If dtItemLastScanned Is Nothing Then
                                dtDB.Rows(0)("ItemLastScanned") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemLastScanned") = dtItemLastScanned
                            End If
                            If guidItemDescriptionID Is Nothing Then
                                dtDB.Rows(0)("ItemDescriptionID") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemDescriptionID") = guidItemDescriptionID
                            End If
                            If strItemNo Is Nothing Then
                                dtDB.Rows(0)("ItemNo") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemNo") = strItemNo
                            End If
                            If strItemCertFileName Is Nothing Then
                                dtDB.Rows(0)("ItemCertFileName") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ItemCertFileName") = strItemCertFileName
                            End If
                            If dtModifiedUTCTime Is Nothing Then
                                dtDB.Rows(0)("ModifiedUTCTime") = DBNull.Value
                            Else
                                dtDB.Rows(0)("ModifiedUTCTime") = dtModifiedUTCTime
                            End If

                            ' The UPDATE's locks are held until the transaction ends. A
                            ' concurrency mismatch still raises DBConcurrencyException, and the
                            ' Catch wraps it.
                            daDB.Update(dtDB)

                        Else
                            'The record was not found so throw an error.
                            Throw New System.ApplicationException("Record not found in table ""Item"".")
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' The transaction is left as it is after a failure; the caller must roll it back or
            ' commit.
            Throw New System.ApplicationException("clsDBItem.Update: Error updating record in table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Updates a record in the Item table.
    ''' </summary>
    Public Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidItemID As Guid, ByVal ParamArray aspParams As SqlParameter())
        ' Partial update inside the caller's transaction. Only the named columns change, and the
        ' result is permanent only when the caller commits.
        Dim strSQL As String
        Try
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                ' The caller's SqlParameter objects are never added to a command here; they are
                ' only read, so the same objects can be passed again in later calls.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'We we need a way to update the record.
                    Using cmdBuilder As New SqlClient.SqlCommandBuilder(daDB)

                        'Fill the Datatable with the database record.
                        Dim dtDB As New DataTable("Item")

                        ' Reads the current row, including changes already made in this
                        ' transaction.
                        daDB.Fill(dtDB)

                        'If the record exists then lets update it.
                        If dtDB.Rows.Count > 0 Then
                            'Loop through the parameter array and assign the new values to the record.
                            For Each spParam As SqlParameter In aspParams
                                ' A parameter whose Value is DBNull.Value is stored as NULL, the
                                ' same as one whose Value is Nothing.
                                If spParam.Value Is Nothing Then
                                    dtDB.Rows(0)(spParam.ParameterName.Trim("@"c)) = System.DBNull.Value
                                Else
                                    dtDB.Rows(0)(spParam.ParameterName.Trim("@"c)) = spParam.Value
                                End If
                            Next spParam

                            'Run the update against the datatable.
                            daDB.Update(dtDB)

                        Else
                            'The record was not found so throw an error.
                            Throw New System.ApplicationException("Record not found in table ""Item"".")
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' The wrapped error leaves stTransaction open for the caller to end.
            Throw New System.ApplicationException("clsDBItem.Update: Error updating record in table ""Item"": " & err.Message, err)
        End Try
    End Sub

#End Region

#Region "clsDBItem.GetDataRow() Methods"

    ''' <summary>
    ''' Returns a DataRow from the Item table.
    ''' </summary>
    Public Shared Function GetDataRow() As DataRow
        ' Starts as Nothing, so Nothing is returned when the table is empty.
        Dim drDB As DataRow = Nothing
        Dim strSQL As String
        Try
            ' No WHERE and no ORDER BY: the query reads the whole table, and the server decides
            ' which row comes first. The method therefore returns an arbitrary row, not a
            ' particular one.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' The whole table is read over this connection even though only one row is kept.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)

                    ' The adapter runs the SELECT and fills the table declared next.
                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        Using dtDB As New DataTable("Item")

                            'Fill the Datatable with the database record.
                            daDB.Fill(dtDB)

                            'If the record exists then lets return the first row.
                            If dtDB.Rows.Count > 0 Then
                                ' Only the first row is handed back. Its fields can be read by
                                ' column name, for example drDB("ItemBarcode").
                                drDB = dtDB.Rows(0)
                            End If

                        End Using

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' A failure to connect or to read ends up here; an empty table is not a failure.
            Throw New System.ApplicationException("clsDBItem.GetDataRow: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' Reached only when nothing was thrown; the result is the first row or Nothing.
        Return drDB
    End Function


    ''' <summary>
    ''' Returns a DataRow from the Item table.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As DataRow
        ' Returns the first row that matches every supplied parameter, or Nothing when none match.
        Dim drDB As DataRow = Nothing
        ' Holds one equality test per parameter. They are joined with AND, so every condition must
        ' hold.
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query; the WHERE clause built below is appended to it.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Each parameter adds "[Name] = @Name", with the column name taken from the parameter
            ' name with its at signs trimmed. The parameter name is written into the SQL text, so
            ' it must be an at sign followed by a plain column name. For example, @ItemBarcode and
            ' @ItemNo give WHERE [ItemBarcode] = @ItemBarcode AND [ItemNo] = @ItemNo.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' With no parameters the WHERE clause is left out and the whole table is read, which
            ' makes this behave like the parameterless overload.
            If asFilter.Count > 0 Then
                ' Join, the Visual Basic string join, puts separators only between items, so a
                ' single parameter gives one condition with no AND.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Opens a private connection for this one read.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' The parameter objects used to build the text are attached here to supply the
                    ' values. A SqlParameter can belong to only one parameter collection, so
                    ' callers should create new parameter objects for each call.
                    cmdDB.Parameters.AddRange(aspParams)

                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        Using dtDB As New DataTable("Item")

                            'Fill the Datatable with the database record.
                            daDB.Fill(dtDB)

                            'If the record exists then lets return the first row.
                            If dtDB.Rows.Count > 0 Then
                                ' The comparisons use "=", so a parameter whose value is DBNull
                                ' matches no row under default NULL semantics; this method cannot
                                ' filter for NULL.
                                drDB = dtDB.Rows(0)
                            End If

                        End Using

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' A parameter name that is not a column makes the server reject the query as an
            ' invalid column, reported here.
            Throw New System.ApplicationException("clsDBItem.GetDataRow: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' The first matching row, or Nothing when the filter matched no rows.
        Return drDB
    End Function

#End Region

#Region "clsDBItem.GetDataTable() Methods"

    ''' <summary>
    ''' Returns a DataTable from the Item table.
    ''' </summary>
    Public Shared Function GetDataTable() As DataTable
        ' Has no initial value; it is assigned inside the Using before Return, and any failure
        ' leaves through the Catch instead.
        Dim dtDB As DataTable
        Dim strSQL As String
        Try
            ' Reads the whole table with no filter or ordering.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Private connection, closed again before the method returns.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)

                    ' The adapter fills the new table from cmdDB.
                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        dtDB = New DataTable("Item")

                        ' Fill creates the columns from the result schema even when no rows
                        ' return, so an empty Item table still gives a DataTable with all eighteen
                        ' columns and a Rows.Count of zero.
                        daDB.Fill(dtDB)

                    End Using

                End Using

                ' The table is already filled, so closing the connection does not affect the
                ' returned data.
                cnDB.Close()

            End Using

        Catch err As Exception
            ' Wraps read failures with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataTable: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' The returned DataTable is detached from the database; changes made to it are not written
        ' back by this class.
        Return dtDB
    End Function


    ''' <summary>
    ''' Returns a DataTable from the Item table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal ParamArray aspParams As SqlParameter()) As DataTable
        ' Filtered version that returns all matching rows, not just the first.
        Dim dtDB As DataTable
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query that receives the same AND-joined WHERE clause as GetDataRow.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' For example, a single parameter @ItemLocationID gives WHERE [ItemLocationID] =
            ' @ItemLocationID and returns every item at that location.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' No parameters means no WHERE clause, so the full table is returned.
            If asFilter.Count > 0 Then
                ' Appended after the FROM clause, so the statement stays one SELECT.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Connection opened for this read only.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' Attaches the caller's parameter objects; as with GetDataRow, each call needs
                    ' new objects.
                    cmdDB.Parameters.AddRange(aspParams)

                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        dtDB = New DataTable("Item")

                        ' Each matching row becomes one DataRow; the DataTable is named Item
                        ' whatever the filter.
                        daDB.Fill(dtDB)

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' Same wrapping and prefix as the unfiltered GetDataTable.
            Throw New System.ApplicationException("clsDBItem.GetDataTable: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' An empty DataTable, not Nothing, when nothing matches.
        Return dtDB
    End Function

#End Region

#Region "clsDBItem.GetDataSet() Methods"

    ''' <summary>
    ''' Returns a Dataset from the Item table.
    ''' </summary>
    Public Shared Function GetDataSet() As DataSet
        ' Returns the whole table inside a new DataSet instead of a bare DataTable.
        Dim dsDB As DataSet
        Dim strSQL As String
        Try
            ' Full-table SELECT, the same as GetDataTable.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Private connection for the read.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)

                    ' The adapter fills the DataSet created next.
                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        dsDB = New DataSet

                        ' Fill(DataSet) adds a table under the adapter's default name "Table", not
                        ' "Item", so callers should read dsDB.Tables(0).
                        daDB.Fill(dsDB)

                    End Using

                End Using

                ' Closed after the fill, so the returned DataSet holds no database resources.
                cnDB.Close()

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataSet: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' A DataSet holding one table, which may have no rows.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal ParamArray aspParams As SqlParameter()) As DataSet
        ' Filtered DataSet read using the same AND-joined equality filter as the other ParamArray
        ' readers.
        Dim dsDB As DataSet
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query for the filtered DataSet.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' One condition per parameter, named after the parameter with at signs trimmed.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' An empty array reads the whole table.
            If asFilter.Count > 0 Then
                ' Adds the WHERE clause built from the conditions.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Private connection for the read.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' Attaches the caller's parameters to this command's collection.
                    cmdDB.Parameters.AddRange(aspParams)

                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        dsDB = New DataSet

                        ' The single result table is again named "Table" inside the DataSet.
                        daDB.Fill(dsDB)

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' Includes errors raised for unknown column names in the filter.
            Throw New System.ApplicationException("clsDBItem.GetDataSet: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet with the matching rows in Tables(0).
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table for the supplied parameters.
    ''' </summary>
    Public Shared Function GetRecord( _
                               ByVal guidItemID As System.Guid) As DataSet
        ' Unlike its siblings, dsDB starts as Nothing here; it is replaced before any normal
        ' return.
        Dim dsDB As DataSet = Nothing
        Dim strSQL As String
        Try
            ' Looks the row up by ItemID only.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Private connection for the lookup.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' AddWithValue binds the Guid as UniqueIdentifier.
                    cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        dsDB = New DataSet

                        ' If no row has this ID, the DataSet still has one table, with columns but
                        ' no rows; the method does not report not-found.
                        daDB.Fill(dsDB)

                    End Using

                End Using

                ' Closed before return; the data is already in dsDB.
                cnDB.Close()

            End Using

        Catch err As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBItem.GetRecord: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' Callers check dsDB.Tables(0).Rows.Count to see whether the item exists.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table for the supplied parameters.
    ''' </summary>
    Public Shared Function GetRecord( _
                               ByVal ParamArray aspParams As SqlParameter()) As DataSet
        ' Same SQL and result as the ParamArray GetDataSet; only the method name differs.
        Dim dsDB As DataSet
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query for the filter.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Builds one equality test per parameter.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' No parameters means every row is returned.
            If asFilter.Count > 0 Then
                ' AND joins the tests, so all must match.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Private connection for this read.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' The parameter objects become part of this command's collection.
                    cmdDB.Parameters.AddRange(aspParams)

                    Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                        'Fill the Datatable with the database record.
                        dsDB = New DataSet

                        ' Matching rows land in the DataSet's single table.
                        daDB.Fill(dsDB)

                    End Using

                End Using

                cnDB.Close()

            End Using

        Catch err As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBItem.GetRecord: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet of matches, possibly empty.
        Return dsDB
    End Function

#End Region

#Region "clsDBItem.GetDataRow() Overloaded Methods"

    ''' <summary>
    ''' Returns a DataRow from the Item table.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As DataRow
        ' Caller-owned connection variant of the parameterless GetDataRow. Fill opens scConnection
        ' if it is closed and closes it again afterwards, so either state works, and an open
        ' connection is left open.
        Dim drDB As DataRow = Nothing
        Dim strSQL As String
        Try
            ' Unfiltered, unordered query, so the returned row is whichever comes first.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                ' The adapter reads through the caller's connection; no transaction is attached.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    Using dtDB As New DataTable("Item")

                        'Fill the Datatable with the database record.
                        daDB.Fill(dtDB)

                        'If the record exists then lets return the first row.
                        If dtDB.Rows.Count > 0 Then
                            ' Keeps only the first row of the filled table.
                            drDB = dtDB.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' The caller's connection is not closed on failure.
            Throw New System.ApplicationException("clsDBItem.GetDataRow: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' First row or Nothing.
        Return drDB
    End Function


    ''' <summary>
    ''' Returns a DataRow from the Item table.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataRow
        ' First row matching all parameters, read over the caller's connection.
        Dim drDB As DataRow = Nothing
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query for the filtered read.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Builds "[Column] = @Column" for each parameter.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' The filter is skipped when there are no parameters.
            If asFilter.Count > 0 Then
                ' Adds the AND-joined WHERE clause.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
                ' This command runs without a transaction, so it cannot be used while scConnection
                ' has a pending transaction.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    Using dtDB As New DataTable("Item")

                        'Fill the Datatable with the database record.
                        daDB.Fill(dtDB)

                        'If the record exists then lets return the first row.
                        If dtDB.Rows.Count > 0 Then
                            ' Only the first match is returned, even when several rows match.
                            drDB = dtDB.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' Read errors are wrapped; the connection's state is left to the caller.
            Throw New System.ApplicationException("clsDBItem.GetDataRow: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' First matching row or Nothing.
        Return drDB
    End Function

#End Region

#Region "clsDBItem.GetDataTable() Overloaded Methods"

    ''' <summary>
    ''' Returns a DataTable from the Item table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As DataTable
        ' Whole-table read over a connection the caller owns, which may be open or closed because
        ' Fill manages a closed one itself.
        Dim dtDB As DataTable
        Dim strSQL As String
        Try
            ' Full-table SELECT.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                ' The adapter is disposed after the fill; the DataTable survives it.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dtDB = New DataTable("Item")

                    ' Fills all rows into a table named Item.
                    daDB.Fill(dtDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataTable: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataTable of every row; it is empty, but still has its columns, when the table is empty.
        Return dtDB
    End Function


    ''' <summary>
    ''' Returns a DataTable from the Item table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        ' Filtered DataTable over the caller's connection.
        Dim dtDB As DataTable
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query for the filter.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Each parameter's name becomes both the column and the placeholder.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' No parameters gives an unfiltered read.
            If asFilter.Count > 0 Then
                ' The conditions are joined with AND.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
                ' Attaches the parameter objects, so they cannot be reused in another call.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dtDB = New DataTable("Item")

                    ' Fills every matching row.
                    daDB.Fill(dtDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataTable: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' Matching rows, possibly none.
        Return dtDB
    End Function

#End Region

#Region "clsDBItem.GetDataSet() Overloaded Methods"

    ''' <summary>
    ''' Returns a Dataset from the Item table.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As DataSet
        ' Whole-table DataSet over the caller's connection.
        Dim dsDB As DataSet
        Dim strSQL As String
        Try
            ' Unfiltered query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)

                ' The adapter uses scConnection without a transaction.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' The result table is named "Table" in the new DataSet.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataSet: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet with one table.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        ' Filtered DataSet over the caller's connection.
        Dim dsDB As DataSet
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' One equality test per parameter.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' The filter is skipped when there are no parameters.
            If asFilter.Count > 0 Then
                ' AND-joined WHERE clause.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
                ' Values come from the parameter objects added here.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' Fills the DataSet's single table.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataSet: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet of the matching rows.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table for the supplied parameters.
    ''' </summary>
    Public Shared Function GetRecord( _
                               ByVal scConnection As SqlClient.SqlConnection, ByVal guidItemID As System.Guid) As DataSet
        ' Looks one ItemID up over the caller's connection and returns the result as a DataSet.
        Dim dsDB As DataSet
        Dim strSQL As String
        Try
            ' Key lookup query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
                ' The key is bound as UniqueIdentifier by type inference.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                ' The adapter reads through scConnection.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' Zero rows when the ID does not exist; no error is raised.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBItem.GetRecord: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet whose first table holds the row, if it exists.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table for the supplied parameters.
    ''' </summary>
    Public Shared Function GetRecord( _
                               ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        ' Same as the filtered GetDataSet over a caller-owned connection, under the GetRecord
        ' name.
        Dim dsDB As DataSet
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Builds the conditions from the parameter names.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' No parameters reads everything.
            If asFilter.Count > 0 Then
                ' AND-joined filter.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
                ' Parameters join this command's collection.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' Fills the matches.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBItem.GetRecord: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet of matches.
        Return dsDB
    End Function

#End Region

#Region "clsDBItem.GetDataRow() Overloaded Methods with Transaction"

    ''' <summary>
    ''' Returns a DataRow from the Item table.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DataRow
        ' Reads inside the caller's transaction, so rows the transaction has inserted or changed
        ' but not yet committed are visible here.
        Dim drDB As DataRow = Nothing
        Dim strSQL As String
        Try
            ' Unfiltered, unordered; the first row is arbitrary.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                ' The command carries stTransaction, which must belong to scConnection.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    Using dtDB As New DataTable("Item")

                        'Fill the Datatable with the database record.
                        daDB.Fill(dtDB)

                        'If the record exists then lets return the first row.
                        If dtDB.Rows.Count > 0 Then
                            ' Keeps the first row read within the transaction.
                            drDB = dtDB.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' Failures leave the transaction for the caller to end.
            Throw New System.ApplicationException("clsDBItem.GetDataRow: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' First row or Nothing.
        Return drDB
    End Function


    ''' <summary>
    ''' Returns a DataRow from the Item table.
    ''' </summary>
    Public Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataRow
        ' First row matching all parameters, read inside the caller's transaction.
        Dim drDB As DataRow = Nothing
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' One "[Column] = @Column" term per parameter.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' An empty array gives an unfiltered read.
            If asFilter.Count > 0 Then
                ' The terms are joined with AND.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' Attaches the parameter objects to this transactional command.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    Using dtDB As New DataTable("Item")

                        'Fill the Datatable with the database record.
                        daDB.Fill(dtDB)

                        'If the record exists then lets return the first row.
                        If dtDB.Rows.Count > 0 Then
                            ' Returns the first match only.
                            drDB = dtDB.Rows(0)
                        End If

                    End Using

                End Using

            End Using

        Catch err As Exception
            ' Wrapped; the transaction is untouched.
            Throw New System.ApplicationException("clsDBItem.GetDataRow: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' First matching row or Nothing.
        Return drDB
    End Function

#End Region

#Region "clsDBItem.GetDataTable() Overloaded Methods with Transaction"

    ''' <summary>
    ''' Returns a DataTable from the Item table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DataTable
        ' Whole-table DataTable read inside the caller's transaction.
        Dim dtDB As DataTable
        Dim strSQL As String
        Try
            ' Unfiltered query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                ' The adapter runs under stTransaction.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dtDB = New DataTable("Item")

                    ' Includes rows made visible by the transaction's own uncommitted work.
                    daDB.Fill(dtDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataTable prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataTable: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' All rows as seen from inside the transaction.
        Return dtDB
    End Function


    ''' <summary>
    ''' Returns a DataTable from the Item table.
    ''' </summary>
    Public Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataTable
        ' Filtered DataTable inside the caller's transaction.
        Dim dtDB As DataTable
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Builds the equality tests.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' No parameters reads everything.
            If asFilter.Count > 0 Then
                ' AND-joined WHERE.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' The parameters become owned by this command's collection.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dtDB = New DataTable("Item")

                    ' Fills all matches.
                    daDB.Fill(dtDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped; the transaction stays open.
            Throw New System.ApplicationException("clsDBItem.GetDataTable: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' Matching rows, possibly none.
        Return dtDB
    End Function

#End Region

#Region "clsDBItem.GetDataSet() Overloaded Methods with Transaction"

    ''' <summary>
    ''' Returns a Dataset from the Item table.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DataSet
        ' Whole-table DataSet read inside the caller's transaction.
        Dim dsDB As DataSet
        Dim strSQL As String
        Try
            ' Unfiltered query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                ' The adapter runs under stTransaction.
                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' The single result table is named "Table".
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetDataSet prefix.
            Throw New System.ApplicationException("clsDBItem.GetDataSet: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet of all rows visible to the transaction.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table.
    ''' </summary>
    Public Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        ' Filtered DataSet inside the caller's transaction.
        Dim dsDB As DataSet
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' One condition per parameter.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' The filter is skipped for an empty array.
            If asFilter.Count > 0 Then
                ' AND-joined WHERE.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' Attaches the parameters to the transactional command.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' Fills the matches.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped; the transaction is left open.
            Throw New System.ApplicationException("clsDBItem.GetDataSet: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet of matches.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table for the supplied parameters.
    ''' </summary>
    Public Shared Function GetRecord( _
                               ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidItemID As System.Guid) As DataSet
        ' Key lookup inside the caller's transaction, returned as a DataSet.
        Dim dsDB As DataSet
        Dim strSQL As String
        Try
            ' Key lookup query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' The key is bound as UniqueIdentifier.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' A row inserted earlier in the same transaction is found here; a missing ID
                    ' gives zero rows, not an error.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped with the GetRecord prefix.
            Throw New System.ApplicationException("clsDBItem.GetRecord: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet with the row, if it exists.
        Return dsDB
    End Function


    ''' <summary>
    ''' Returns a Dataset from the Item table for the supplied parameters.
    ''' </summary>
    Public Shared Function GetRecord( _
                               ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As DataSet
        ' Filtered DataSet inside the caller's transaction, under the GetRecord name; the SQL
        ' matches the filtered GetDataSet.
        Dim dsDB As DataSet
        Dim asFilter As List(Of String)
        Dim spParam As SqlParameter
        Dim strSQL As String
        Try
            'Build the WHERE clause and put together the final SQL.
            asFilter = New List(Of String)
            ' Base query.
            strSQL = "SELECT [ItemID], [ItemSize], [ItemLength], [ItemNoOfLegs], [ItemWWL], [ItemLocationID], [ItemCertificateNo], [ItemLastTagged], [ItemisRepaired], [ItemisOutOfService], [ItemInitials], [ItemBarcode], [ItemSerialNo], [ItemLastScanned], [ItemDescriptionID], [ItemNo], [ItemCertFileName], [ModifiedUTCTime] FROM [Item]"
            ' Conditions come from the parameter names.
            For Each spParam In aspParams
                asFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next spParam
            ' No parameters reads the whole table.
            If asFilter.Count > 0 Then
                ' AND-joined WHERE.
                strSQL += " WHERE " & Join(asFilter.ToArray, " AND ")
            End If

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' Attaches the parameter objects.
                cmdDB.Parameters.AddRange(aspParams)

                Using daDB As New SqlClient.SqlDataAdapter(cmdDB)

                    'Fill the Datatable with the database record.
                    dsDB = New DataSet

                    ' Fills the matches.
                    daDB.Fill(dsDB)

                End Using

            End Using

        Catch err As Exception
            ' Wrapped; the transaction is untouched.
            Throw New System.ApplicationException("clsDBItem.GetRecord: Error retrieving data from table ""Item"": " & err.Message, err)
        End Try
        ' DataSet of matches.
        Return dsDB
    End Function

#End Region

#Region "clsDBItem.Delete() Methods"

    ''' <summary>
    ''' Removes a record from the Item table by its primary key.
    ''' </summary>
    Public Shared Sub Delete(ByVal guidItemID As System.Guid)
        ' Deletes by key on its own connection. The count of deleted rows is discarded, so
        ' deleting an ID that does not exist succeeds silently.
        Dim strSQL As String
        Try
            ' Removes only rows whose ItemID equals the argument. Rows in other tables are not
            ' touched here, and if the database enforces references to this row, the DELETE fails.
            strSQL = "DELETE FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cnDB As New SqlClient.SqlConnection(g_strConnectionString)
                ' Private connection, so the delete commits on its own.
                cnDB.Open()

                Using cmdDB As New SqlClient.SqlCommand(strSQL, cnDB)
                    ' The key is bound as UniqueIdentifier.
                    cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                    ' The number of rows deleted is not checked.
                    cmdDB.ExecuteNonQuery()

                End Using

                ' Close before dispose; Using would close it anyway.
                cnDB.Close()

            End Using

        Catch err As Exception
            ' Wrapped with the Delete prefix; constraint errors appear as the inner SqlException.
            Throw New System.ApplicationException("clsDBItem.Delete: Error deleting data from table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Removes a record from the Item table by its primary key.
    ''' </summary>
    Public Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidItemID As System.Guid)
        ' The caller's connection must already be open, because ExecuteNonQuery does not open it;
        ' it is left open afterwards.
        Try
            Dim strSQL As String

            ' Key-based DELETE, as in the other overloads.
            strSQL = "DELETE FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection)
                ' Binds the key to delete.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                ' Runs without a transaction, so it fails if scConnection has a pending
                ' transaction.
                cmdDB.ExecuteNonQuery()

            End Using

        Catch err As Exception
            ' Wrapped; the connection is not closed.
            Throw New System.ApplicationException("clsDBItem.Delete: Error deleting data from table ""Item"": " & err.Message, err)
        End Try
    End Sub


    ''' <summary>
    ''' Removes a record from the Item table by its primary key.
    ''' </summary>
    Public Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidItemID As System.Guid)
        ' The row's removal becomes permanent only when the caller commits stTransaction, and a
        ' rollback restores it.
        Try
            Dim strSQL As String

            ' Key-based DELETE.
            strSQL = "DELETE FROM [Item] WHERE [ItemID] = @ItemID"

            'Execute the query.
            Using cmdDB As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                ' Binds the key to delete.
                cmdDB.Parameters.AddWithValue("@ItemID", guidItemID)

                ' The delete's locks are held until the transaction ends.
                cmdDB.ExecuteNonQuery()

            End Using

        Catch err As Exception
            ' Wrapped; the transaction is left for the caller to end.
            Throw New System.ApplicationException("clsDBItem.Delete: Error deleting data from table ""Item"": " & err.Message, err)
        End Try
    End Sub

#End Region

#Region "Get Tracking"
    ''' <summary>
    ''' Records a tracking entry for one item. It asks BrivaTor.clsDBItem_tracking for rows with
    ''' this ItemID, then calls that class's Update when any rows exist and its Insert otherwise,
    ''' passing the ID, peer key and date unchanged. There is no Try block here, so exceptions from
    ''' those calls reach the caller unwrapped.
    ''' </summary>
    Public Shared Sub UpdateItemTracking(ByVal guidID As System.Guid, ByVal guidPeerKey As System.Guid, ByVal modifiedDate As Date)
        Dim dt As DataTable
        ' When guidID equals Nothing the method does nothing and raises no error.
        If guidID <> Nothing Then
            ' A new SqlParameter is built on every call, so no parameter object is shared between
            ' calls; the result table is used only for its row count.
            dt = BrivaTor.clsDBItem_tracking.GetDataTable(New SqlClient.SqlParameter("@ItemID", guidID))
            ' One or more existing rows lead to Update; only an empty result leads to Insert.
            If dt.Rows.Count > 0 Then
                BrivaTor.clsDBItem_tracking.Update(guidID, guidPeerKey, modifiedDate)
            Else
                ' The lookup and this Insert run as separate calls with no shared transaction
                ' between them.
                BrivaTor.clsDBItem_tracking.Insert(guidID, guidPeerKey, modifiedDate)
            End If
        End If
    End Sub
#End Region

End Class
