' Stand-in for Microsoft Sync Framework's RelationalSyncProvider and its batch event arguments
' (DbBatchAppliedEventArgs, DbBatchSpooledEventArgs in Microsoft.Synchronization.Data).
Imports System.Collections.Generic
Imports System.Data

Namespace Microsoft.Synchronization.Data

#Region " DbBatchAppliedEventArgs "

    ''' <summary>
    ''' Raised by the destination provider after it has applied one batch.
    ''' </summary>
    Public Class DbBatchAppliedEventArgs
        Inherits EventArgs

        Private m_uintCurrentBatchNumber As UInteger
        Private m_uintTotalBatchesToApply As UInteger

        Friend Sub New(ByVal uintCurrentBatchNumber As UInteger, ByVal uintTotalBatchesToApply As UInteger)
            m_uintCurrentBatchNumber = uintCurrentBatchNumber
            m_uintTotalBatchesToApply = uintTotalBatchesToApply
        End Sub

        ''' <summary>1-based number of the batch just applied.</summary>
        Public ReadOnly Property CurrentBatchNumber As UInteger
            Get
                Return m_uintCurrentBatchNumber
            End Get
        End Property

        ''' <summary>How many batches this synchronization applies.</summary>
        Public ReadOnly Property TotalBatchesToApply As UInteger
            Get
                Return m_uintTotalBatchesToApply
            End Get
        End Property

    End Class

#End Region

#Region " DbBatchSpooledEventArgs "

    ''' <summary>
    ''' Raised by the source provider for each batch of changes it has collected.
    ''' </summary>
    Public Class DbBatchSpooledEventArgs
        Inherits EventArgs

        Private m_uintCurrentBatchNumber As UInteger
        Private m_uintTotalBatchesSpooled As UInteger

        Friend Sub New(ByVal uintCurrentBatchNumber As UInteger, ByVal uintTotalBatchesSpooled As UInteger)
            m_uintCurrentBatchNumber = uintCurrentBatchNumber
            m_uintTotalBatchesSpooled = uintTotalBatchesSpooled
        End Sub

        ''' <summary>1-based number of the batch just collected.</summary>
        Public ReadOnly Property CurrentBatchNumber As UInteger
            Get
                Return m_uintCurrentBatchNumber
            End Get
        End Property

        ''' <summary>How many batches the changes were split into.</summary>
        Public ReadOnly Property TotalBatchesSpooled As UInteger
            Get
                Return m_uintTotalBatchesSpooled
            End Get
        End Property

    End Class

#End Region

#Region " RelationalSyncProvider "

    ''' <summary>
    ''' A database taking part in a synchronization: its connection and the scope it syncs.
    ''' The connection may be closed; it is opened for each step and closed again.
    ''' </summary>
    Public MustInherit Class RelationalSyncProvider

        Private m_strScopeName As String
        Private m_objConnection As IDbConnection
        Private m_uintMemoryDataCacheSize As UInteger

        ''' <summary>Raised on the destination after each batch is applied (batching only).</summary>
        Public Event BatchApplied As EventHandler(Of DbBatchAppliedEventArgs)
        ''' <summary>Raised on the source for each batch of changes collected (batching only).</summary>
        Public Event BatchSpooled As EventHandler(Of DbBatchSpooledEventArgs)

#Region " Properties "

        ''' <summary>Name of the provisioned scope to synchronize.</summary>
        Public Property ScopeName As String
            Get
                Return m_strScopeName
            End Get
            Set(ByVal value As String)
                m_strScopeName = value
            End Set
        End Property

        ''' <summary>Connection to the provider's database.</summary>
        Public Property Connection As IDbConnection
            Get
                Return m_objConnection
            End Get
            Set(ByVal value As IDbConnection)
                m_objConnection = value
            End Set
        End Property

        ''' <summary>
        ''' Batch size in kilobytes. 0 (the default) sends all changes at once and raises no batch
        ''' events; above 0 the changes are split into batches of about this size.
        ''' </summary>
        Public Property MemoryDataCacheSize As UInteger
            Get
                Return m_uintMemoryDataCacheSize
            End Get
            Set(ByVal value As UInteger)
                m_uintMemoryDataCacheSize = value
            End Set
        End Property

#End Region

#Region " Event raisers "

        Friend Sub OnBatchApplied(ByVal e As DbBatchAppliedEventArgs)
            RaiseEvent BatchApplied(Me, e)
        End Sub

        Friend Sub OnBatchSpooled(ByVal e As DbBatchSpooledEventArgs)
            RaiseEvent BatchSpooled(Me, e)
        End Sub

#End Region

#Region " Scope "

        Friend Function GetScopeDescription() As DbSyncScopeDescription
            Return mdlSyncStore.DescribeScope(m_objConnection, m_strScopeName)
        End Function

        Friend Function IsScopeProvisioned() As Boolean
            Return mdlSyncStore.ScopeExists(m_objConnection, m_strScopeName)
        End Function

#End Region

#Region " ReadRows "

        ''' <summary>
        ''' All rows of the table, values in the order of objTable.Columns.
        ''' </summary>
        Friend Function ReadRows(ByVal objTable As DbSyncTableDescription) As List(Of Object())
            Dim lstRows As New List(Of Object())
            Dim blnOpened As Boolean = mdlSyncStore.OpenConnection(m_objConnection)
            Try
                Using objCommand As IDbCommand = m_objConnection.CreateCommand()
                    Dim lstNames As New List(Of String)
                    For Each objColumn As DbSyncColumnDescription In objTable.Columns
                        lstNames.Add(mdlSyncStore.QuoteName(objColumn.ColumnName))
                    Next
                    objCommand.CommandText = "SELECT " & String.Join(", ", lstNames.ToArray()) & " FROM " & mdlSyncStore.QuoteName(objTable.TableName)

                    Using objReader As IDataReader = objCommand.ExecuteReader()
                        While objReader.Read()
                            Dim objValues(objTable.Columns.Count - 1) As Object
                            For intIndex As Integer = 0 To objValues.Length - 1
                                objValues(intIndex) = objReader.GetValue(intIndex)
                            Next
                            lstRows.Add(objValues)
                        End While
                    End Using
                End Using
            Finally
                mdlSyncStore.CloseConnection(m_objConnection, blnOpened)
            End Try
            Return lstRows
        End Function

#End Region

#Region " GetChanges "

        ''' <summary>
        ''' Compares the source rows with this provider's rows of the same table by primary key:
        ''' a missing row becomes an insert, a row with any differing value an update.
        ''' </summary>
        Friend Function GetChanges(ByVal objTable As DbSyncTableDescription, ByVal lstSourceRows As List(Of Object())) As List(Of DbSyncRowChange)
            Dim lstChanges As New List(Of DbSyncRowChange)
            Dim dicExisting As New Dictionary(Of String, Object())

            For Each objRow As Object() In ReadRows(objTable)
                dicExisting(GetRowKey(objTable, objRow)) = objRow
            Next

            For Each objRow As Object() In lstSourceRows
                Dim objExisting As Object() = Nothing
                Dim blnChanged As Boolean = False

                If dicExisting.TryGetValue(GetRowKey(objTable, objRow), objExisting) Then
                    For intIndex As Integer = 0 To objRow.Length - 1
                        If Not String.Equals(mdlSyncStore.NormalizeValue(objRow(intIndex)), mdlSyncStore.NormalizeValue(objExisting(intIndex))) Then
                            blnChanged = True
                            Exit For
                        End If
                    Next
                    If blnChanged Then
                        lstChanges.Add(New DbSyncRowChange With {.Table = objTable, .Values = objRow, .IsInsert = False})
                    End If
                Else
                    lstChanges.Add(New DbSyncRowChange With {.Table = objTable, .Values = objRow, .IsInsert = True})
                End If
            Next

            Return lstChanges
        End Function

        Private Function GetRowKey(ByVal objTable As DbSyncTableDescription, ByVal objRow As Object()) As String
            Dim objKey As New System.Text.StringBuilder()
            For intIndex As Integer = 0 To objTable.Columns.Count - 1
                If objTable.Columns(intIndex).IsPrimaryKey Then
                    objKey.Append(mdlSyncStore.NormalizeValue(objRow(intIndex))).Append(ChrW(1))
                End If
            Next
            Return objKey.ToString()
        End Function

#End Region

#Region " ApplyChanges "

        ''' <summary>
        ''' Inserts / updates the rows of one batch in one transaction.
        ''' </summary>
        Friend Sub ApplyChanges(ByVal lstChanges As List(Of DbSyncRowChange))
            Dim blnOpened As Boolean = mdlSyncStore.OpenConnection(m_objConnection)
            Try
                Using objTransaction As IDbTransaction = m_objConnection.BeginTransaction()
                    For Each objChange As DbSyncRowChange In lstChanges
                        Using objCommand As IDbCommand = m_objConnection.CreateCommand()
                            objCommand.Transaction = objTransaction
                            If objChange.IsInsert Then
                                BuildInsert(objCommand, objChange)
                            Else
                                BuildUpdate(objCommand, objChange)
                            End If
                            If objCommand.CommandText IsNot Nothing Then
                                objCommand.ExecuteNonQuery()
                            End If
                        End Using
                    Next
                    objTransaction.Commit()
                End Using
            Finally
                mdlSyncStore.CloseConnection(m_objConnection, blnOpened)
            End Try
        End Sub

        Private Sub BuildInsert(ByVal objCommand As IDbCommand, ByVal objChange As DbSyncRowChange)
            Dim lstNames As New List(Of String)
            Dim lstParameters As New List(Of String)

            For intIndex As Integer = 0 To objChange.Table.Columns.Count - 1
                lstNames.Add(mdlSyncStore.QuoteName(objChange.Table.Columns(intIndex).ColumnName))
                lstParameters.Add("@p" & intIndex)
                mdlSyncStore.AddParameter(objCommand, "@p" & intIndex, objChange.Values(intIndex))
            Next

            objCommand.CommandText = "INSERT INTO " & mdlSyncStore.QuoteName(objChange.Table.TableName) & _
                " (" & String.Join(", ", lstNames.ToArray()) & ") VALUES (" & String.Join(", ", lstParameters.ToArray()) & ")"
        End Sub

        ''' <summary>
        ''' Leaves CommandText Nothing when the table has no column outside the key.
        ''' </summary>
        Private Sub BuildUpdate(ByVal objCommand As IDbCommand, ByVal objChange As DbSyncRowChange)
            Dim lstSet As New List(Of String)
            Dim lstWhere As New List(Of String)

            For intIndex As Integer = 0 To objChange.Table.Columns.Count - 1
                Dim strColumn As String = mdlSyncStore.QuoteName(objChange.Table.Columns(intIndex).ColumnName)
                If objChange.Table.Columns(intIndex).IsPrimaryKey Then
                    lstWhere.Add(strColumn & " = @p" & intIndex)
                Else
                    lstSet.Add(strColumn & " = @p" & intIndex)
                End If
                mdlSyncStore.AddParameter(objCommand, "@p" & intIndex, objChange.Values(intIndex))
            Next

            If lstSet.Count > 0 Then
                objCommand.CommandText = "UPDATE " & mdlSyncStore.QuoteName(objChange.Table.TableName) & _
                    " SET " & String.Join(", ", lstSet.ToArray()) & " WHERE " & String.Join(" AND ", lstWhere.ToArray())
            End If
        End Sub

#End Region

    End Class

#End Region

End Namespace
