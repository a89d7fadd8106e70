' Stand-in for Microsoft Sync Framework's SyncOrchestrator, SyncDirectionOrder and
' SyncOperationStatistics (Microsoft.Synchronization). Synchronize copies the rows of the scope's
' tables from one relational provider's database to the other's, compared by primary key.
Imports System.Collections.Generic
Imports Microsoft.Synchronization.Data

Namespace Microsoft.Synchronization

#Region " SyncDirectionOrder "

    ''' <summary>
    ''' Which way changes flow between LocalProvider and RemoteProvider.
    ''' </summary>
    Public Enum SyncDirectionOrder
        ''' <summary>Changes go from LocalProvider to RemoteProvider.</summary>
        Upload = 0
    End Enum

#End Region

#Region " SyncOperationStatistics "

    ''' <summary>
    ''' What one Synchronize call did.
    ''' </summary>
    Public Class SyncOperationStatistics

        Private m_dtSyncStartTime As DateTime
        Private m_dtSyncEndTime As DateTime
        Private m_intUploadChangesTotal As Integer
        Private m_intDownloadChangesTotal As Integer

        Friend Sub New(ByVal dtSyncStartTime As DateTime, ByVal dtSyncEndTime As DateTime, _
                       ByVal intUploadChangesTotal As Integer, ByVal intDownloadChangesTotal As Integer)
            m_dtSyncStartTime = dtSyncStartTime
            m_dtSyncEndTime = dtSyncEndTime
            m_intUploadChangesTotal = intUploadChangesTotal
            m_intDownloadChangesTotal = intDownloadChangesTotal
        End Sub

        ''' <summary>Local time at which Synchronize started.</summary>
        Public ReadOnly Property SyncStartTime As DateTime
            Get
                Return m_dtSyncStartTime
            End Get
        End Property

        ''' <summary>Local time at which Synchronize finished.</summary>
        Public ReadOnly Property SyncEndTime As DateTime
            Get
                Return m_dtSyncEndTime
            End Get
        End Property

        ''' <summary>Rows inserted or updated in the RemoteProvider's database.</summary>
        Public ReadOnly Property UploadChangesTotal As Integer
            Get
                Return m_intUploadChangesTotal
            End Get
        End Property

        ''' <summary>Rows applied to the LocalProvider's database (always 0 for Upload).</summary>
        Public ReadOnly Property DownloadChangesTotal As Integer
            Get
                Return m_intDownloadChangesTotal
            End Get
        End Property

    End Class

#End Region

#Region " SyncOrchestrator "

    ''' <summary>
    ''' Runs a synchronization between two providers that share a scope name.
    ''' </summary>
    Public Class SyncOrchestrator

        Private m_objLocalProvider As RelationalSyncProvider
        Private m_objRemoteProvider As RelationalSyncProvider
        Private m_enmDirection As SyncDirectionOrder = SyncDirectionOrder.Upload

        ''' <summary>The provider whose rows are sent with Upload.</summary>
        Public Property LocalProvider As RelationalSyncProvider
            Get
                Return m_objLocalProvider
            End Get
            Set(ByVal value As RelationalSyncProvider)
                m_objLocalProvider = value
            End Set
        End Property

        ''' <summary>The provider that receives the rows with Upload.</summary>
        Public Property RemoteProvider As RelationalSyncProvider
            Get
                Return m_objRemoteProvider
            End Get
            Set(ByVal value As RelationalSyncProvider)
                m_objRemoteProvider = value
            End Set
        End Property

        Public Property Direction As SyncDirectionOrder
            Get
                Return m_enmDirection
            End Get
            Set(ByVal value As SyncDirectionOrder)
                m_enmDirection = value
            End Set
        End Property

#Region " Synchronize "

        ''' <summary>
        ''' Reads the scope's tables from the source (LocalProvider), inserts the rows missing in the
        ''' destination (RemoteProvider) and updates the rows that differ, matched by primary key. Rows
        ''' found only in the destination are left. With the source's MemoryDataCacheSize above 0 the
        ''' changes go in batches of about that many kilobytes: the source raises BatchSpooled and the
        ''' destination BatchApplied for each batch.
        ''' </summary>
        Public Function Synchronize() As SyncOperationStatistics
            Dim dtStart As DateTime = DateTime.Now

            If m_objLocalProvider Is Nothing OrElse m_objRemoteProvider Is Nothing Then
                Throw New ApplicationException("LocalProvider and RemoteProvider must both be set before Synchronize.")
            End If

            Dim objSource As RelationalSyncProvider = m_objLocalProvider
            Dim objDestination As RelationalSyncProvider = m_objRemoteProvider

            Dim objScope As DbSyncScopeDescription = objSource.GetScopeDescription()
            If Not objDestination.IsScopeProvisioned() Then
                Throw New ApplicationException("The scope '" & objDestination.ScopeName & "' has not been provisioned in the destination database.")
            End If

            ' Collect the changes of all tables, in scope order.
            Dim lstChanges As New List(Of DbSyncRowChange)
            For Each objTable As DbSyncTableDescription In objScope.Tables
                lstChanges.AddRange(objDestination.GetChanges(objTable, objSource.ReadRows(objTable)))
            Next

            Dim lstBatches As List(Of List(Of DbSyncRowChange)) = SplitIntoBatches(lstChanges, objSource.MemoryDataCacheSize)
            Dim blnBatching As Boolean = (objSource.MemoryDataCacheSize > 0UI)
            Dim uintTotal As UInteger = CUInt(lstBatches.Count)

            If blnBatching Then
                For intIndex As Integer = 0 To lstBatches.Count - 1
                    objSource.OnBatchSpooled(New DbBatchSpooledEventArgs(CUInt(intIndex + 1), uintTotal))
                Next
            End If

            For intIndex As Integer = 0 To lstBatches.Count - 1
                objDestination.ApplyChanges(lstBatches(intIndex))
                If blnBatching Then
                    objDestination.OnBatchApplied(New DbBatchAppliedEventArgs(CUInt(intIndex + 1), uintTotal))
                End If
            Next

            Return New SyncOperationStatistics(dtStart, DateTime.Now, lstChanges.Count, 0)
        End Function

#End Region

#Region " SplitIntoBatches "

        ''' <summary>
        ''' One batch holding everything when uintCacheSizeKB is 0; otherwise batches whose estimated
        ''' size stays within uintCacheSizeKB kilobytes (a single larger row gets a batch of its own).
        ''' No changes give no batches.
        ''' </summary>
        Private Function SplitIntoBatches(ByVal lstChanges As List(Of DbSyncRowChange), ByVal uintCacheSizeKB As UInteger) As List(Of List(Of DbSyncRowChange))
            Dim lstBatches As New List(Of List(Of DbSyncRowChange))
            If lstChanges.Count = 0 Then
                Return lstBatches
            End If

            If uintCacheSizeKB = 0UI Then
                lstBatches.Add(lstChanges)
                Return lstBatches
            End If

            Dim lngLimit As Long = CLng(uintCacheSizeKB) * 1024L
            Dim lstCurrent As New List(Of DbSyncRowChange)
            Dim lngCurrentSize As Long = 0

            For Each objChange As DbSyncRowChange In lstChanges
                Dim lngRowSize As Long = mdlSyncStore.GetRowSize(objChange.Values)
                If lstCurrent.Count > 0 AndAlso lngCurrentSize + lngRowSize > lngLimit Then
                    lstBatches.Add(lstCurrent)
                    lstCurrent = New List(Of DbSyncRowChange)
                    lngCurrentSize = 0
                End If
                lstCurrent.Add(objChange)
                lngCurrentSize += lngRowSize
            Next
            lstBatches.Add(lstCurrent)

            Return lstBatches
        End Function

#End Region

    End Class

#End Region

End Namespace
