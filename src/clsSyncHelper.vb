' Copies data from a SQL Server database into a SQL Server Compact file using Sync Framework.
' SyncData is the entry point. It builds a SqlSyncProvider, provisioning the server scope on first
' use from the configured table list, and wraps the CE connection in a SqlCeSyncProvider. It then
' runs one Upload pass with SQL Server as the local side, so changes flow from the server into the
' CE file. Before that pass, an unprovisioned CE file gets its schema from the scope description
' on the constructor's server. Batch progress from either provider is re-raised through this
' class's public events.
Imports Microsoft.Synchronization
Imports Microsoft.Synchronization.Data.SqlServerCe
Imports Microsoft.Synchronization.Data
Imports Microsoft.Synchronization.Data.SqlServer
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Configuration

Public Class clsSyncHelper

    ''' <summary>
    ''' Both fields hold the providers of the most recent SyncData call, and each call replaces
    ''' them.
    ''' </summary>
    Private WithEvents m_srcProvider As RelationalSyncProvider
    Private WithEvents m_destProvider As RelationalSyncProvider

    ''' <summary>
    ''' Used only to read the scope description when provisioning a CE file. The CE schema therefore
    ''' comes from this server, not from the connection string passed to SyncData.
    ''' </summary>
    Private m_strServerConnectionString As String

#Region " New "

    Public Sub New(ByVal strServerConnectionString As String)
        m_strServerConnectionString = strServerConnectionString
    End Sub

#End Region

#Region " SynchronizeProviders "

    ''' <summary>
    ''' Upload sends changes from localProvider to remoteProvider. Provisioning runs before
    ''' Synchronize, so a CE side lacking the scope has it in place before any batch is applied.
    ''' </summary>
    Public Function SynchronizeProviders(ByVal localProvider As RelationalSyncProvider, _
                                         ByVal remoteProvider As RelationalSyncProvider) As SyncOperationStatistics

        Dim syncOrchestrator As SyncOrchestrator = New SyncOrchestrator()
        syncOrchestrator.LocalProvider = localProvider
        syncOrchestrator.RemoteProvider = remoteProvider
        syncOrchestrator.Direction = SyncDirectionOrder.Upload

        ' TryCast yields Nothing for a SqlSyncProvider, and the check ignores Nothing. Only a CE
        ' side is provisioned here, and checking both arguments covers either order of providers.
        CheckIfProviderNeedsSchema(TryCast(localProvider, SqlCeSyncProvider))
        CheckIfProviderNeedsSchema(TryCast(remoteProvider, SqlCeSyncProvider))

        Return syncOrchestrator.Synchronize()
    End Function

#End Region

#Region " CheckIfProviderNeedsSchema "

    Private Sub CheckIfProviderNeedsSchema(ByVal localProvider As SqlCeSyncProvider)

        If Not (localProvider Is Nothing) Then
            Dim localCeConn As SqlCeConnection = DirectCast(localProvider.Connection, SqlCeConnection)
            Dim scopeProvision As SqlCeSyncScopeProvisioning = New SqlCeSyncScopeProvisioning(localCeConn)

            ' Checking if the provider has already been provisioned with the scope
            Dim localScopeName As String = localProvider.ScopeName
            ' Provisioning happens once per CE file. Later syncs find the scope and skip the
            ' server round-trip entirely.
            If (scopeProvision.ScopeExists(localScopeName) = False) Then
                ' Getting the schema from server database
                Dim scopeDesc As DbSyncScopeDescription
                ' The server connection exists only while the description is read, and the Using
                ' disposes it before Apply writes to the CE file.
                Using sqlConn As New SqlConnection(m_strServerConnectionString)
                    scopeDesc = SqlSyncDescriptionBuilder.GetDescriptionForScope(g_strSyncScope, sqlConn)
                End Using

                ' Provision the subscriber database to the scope 
                scopeProvision.PopulateFromScopeDescription(scopeDesc)
                scopeProvision.Apply()
            End If
        End If
    End Sub

#End Region

#Region " ConfigureSqlSyncProvider "

    ''' <summary>
    ''' The SqlConnection created here is not disposed in this method. SyncData disposes it through
    ''' the provider after synchronizing.
    ''' </summary>
    Public Function ConfigureSqlSyncProvider(ByVal strSQLServerConn As String) As SqlSyncProvider

        Dim serverProvider As SqlSyncProvider = New SqlSyncProvider()
        serverProvider.ScopeName = g_strSyncScope
        serverProvider.Connection = New SqlConnection(strSQLServerConn)

        Dim scopeDesc As DbSyncScopeDescription = New DbSyncScopeDescription(g_strSyncScope)
        Dim scopeConfig As SqlSyncScopeProvisioning = New SqlSyncScopeProvisioning(CType(serverProvider.Connection, SqlConnection))


        ' The scope is built only when the server lacks it, so changing SyncScopeTableNames
        ' afterwards has no effect on a server that is already provisioned.
        If (scopeConfig.ScopeExists(g_strSyncScope) = False) Then
            ' This setting must be present whenever the scope is missing, because Split is called
            ' on its value directly.
            Dim strSyncScopeTables As String = ConfigurationManager.AppSettings("SyncScopeTableNames")
            Dim strTableNames As String()
            strTableNames = strSyncScopeTables.Split(","c)

            For Each strTableName As String In strTableNames
                ' Entries are trimmed before use. For example, "Orders, Items" splits into
                ' "Orders" and " Items" and describes the tables Orders and Items.
                If Not (strTableName.Trim() Is String.Empty) Then
                    scopeDesc.Tables.Add(SqlSyncDescriptionBuilder.GetDescriptionForTable(strTableName.Trim(), CType(serverProvider.Connection, SqlConnection)))
                End If
            Next

            scopeConfig.PopulateFromScopeDescription(scopeDesc)
            scopeConfig.SetCreateTableDefault(DbSyncCreationOption.Create)
            scopeConfig.Apply()
        End If

        ' Handlers are attached to the freshly created provider each call, so one sync raises each
        ' batch event once per batch.
        AddHandler serverProvider.BatchApplied, AddressOf SQLServer_BatchApplied
        AddHandler serverProvider.BatchSpooled, AddressOf SQLServer_BatchSpooled

        Return serverProvider
    End Function

#End Region

#Region " ConfigureCESyncProvider "

    ''' <summary>
    ''' The caller owns sqlCeConnection. SyncData creates it and disposes it after synchronizing.
    ''' </summary>
    Public Function ConfigureCESyncProvider(ByVal sqlCeConnection As SqlCeConnection) As SqlCeSyncProvider

        Dim clientProvider As SqlCeSyncProvider = New SqlCeSyncProvider()
        clientProvider.ScopeName = g_strSyncScope
        clientProvider.Connection = sqlCeConnection

        AddHandler clientProvider.BatchApplied, AddressOf CEServer_BatchApplied
        AddHandler clientProvider.BatchSpooled, AddressOf CEServer_BatchSpooled

        Return clientProvider
    End Function

#End Region

#Region " SQLServer_BatchSpooled "

    ''' <summary>
    ''' These four handlers forward provider batch events unchanged, with the provider as sender, so
    ''' listeners of this class see progress without holding the providers.
    ''' </summary>
    Private Sub SQLServer_BatchSpooled(sender As Object, e As Microsoft.Synchronization.Data.DbBatchSpooledEventArgs)
        RaiseEvent SQLServerBatchSpooledEvent(sender, e)
    End Sub

#End Region

#Region " SQLServer_BatchApplied "

    Private Sub SQLServer_BatchApplied(sender As Object, e As Microsoft.Synchronization.Data.DbBatchAppliedEventArgs)
        RaiseEvent SQLServerBatchAppliedEvent(sender, e)
    End Sub

#End Region

#Region " CEServer_BatchSpooled "

    Private Sub CEServer_BatchSpooled(sender As Object, e As Microsoft.Synchronization.Data.DbBatchSpooledEventArgs)
        RaiseEvent CEServerBatchSpooledEvent(sender, e)
    End Sub

#End Region

#Region " CEServer_BatchApplied "

    Private Sub CEServer_BatchApplied(sender As Object, e As Microsoft.Synchronization.Data.DbBatchAppliedEventArgs)
        RaiseEvent CEServerBatchAppliedEvent(sender, e)
    End Sub

#End Region

#Region " ReadTableWatermarks "

    ''' <summary>
    ''' Produces key:value pairs, each followed by a comma. For example, {Orders=5, Items=12} gives
    ''' "Orders:5,Items:12,", and an empty dictionary gives "". Pair order follows Dictionary
    ''' enumeration.
    ''' </summary>
    Private Function ReadTableWatermarks(ByVal dictionary As Dictionary(Of String, ULong)) As String
        Dim strBuilder As StringBuilder = New StringBuilder()
        Dim dictionaryCopy As Dictionary(Of String, ULong) = New Dictionary(Of String, ULong)(dictionary)

        For Each pair As KeyValuePair(Of String, ULong) In dictionaryCopy
            strBuilder.Append(pair.Key).Append(":").Append(pair.Value).Append(",")
        Next

        Return strBuilder.ToString()
    End Function

#End Region

#Region " SyncData "

    Public Function SyncData(ByVal strSqlConn As String, ByVal strCEConn As String) As SyncOperationStatistics
        m_srcProvider = ConfigureSqlSyncProvider(strSqlConn)

        ' Created here and disposed in the Finally, so the CE file is released even when
        ' Synchronize throws.
        Dim myConnection As SqlCeConnection = New SqlCeConnection(strCEConn)
        m_destProvider = ConfigureCESyncProvider(myConnection)

        ' Read from app configuration on every call. A value that is not numeric makes CUInt throw
        ' InvalidCastException.
        m_srcProvider.MemoryDataCacheSize = CUInt(ConfigurationManager.AppSettings("MemoryDataCacheSize"))

        Dim LastSync As SyncOperationStatistics
        Try
            LastSync = SynchronizeProviders(m_srcProvider, m_destProvider)
        Finally
            ' Disposes the SqlConnection made in ConfigureSqlSyncProvider. Any exception from the
            ' sync still propagates after both connections are closed.
            m_srcProvider.Connection.Dispose()
            myConnection.Dispose()
        End Try

        Return LastSync

    End Function

#End Region

#Region " SQLServer BatchSpooled/Applied Events "

    Private Sub m_srcProvider_BatchApplied(ByVal sender As Object, ByVal e As DbBatchAppliedEventArgs)
        RaiseEvent SQLServerBatchAppliedEvent(sender, e)
    End Sub

    Private Sub m_srcProvider_BatchSpooled(ByVal sender As Object, ByVal e As DbBatchSpooledEventArgs)
        RaiseEvent SQLServerBatchSpooledEvent(sender, e)
    End Sub

#End Region

#Region " CE BatchSpooled/Applied Events "

    Private Sub m_destProvider_BatchApplied(ByVal sender As Object, ByVal e As DbBatchAppliedEventArgs)
        RaiseEvent CEServerBatchAppliedEvent(sender, e)
    End Sub

    Private Sub m_destProvider_BatchSpooled(ByVal sender As Object, ByVal e As DbBatchSpooledEventArgs)
        RaiseEvent CEServerBatchSpooledEvent(sender, e)
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' RaiseEvent calls listeners synchronously, so a slow handler delays the sync at that batch.
    ''' </summary>
    Public Event SQLServerBatchAppliedEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchAppliedEventArgs)
    Public Event SQLServerBatchSpooledEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchSpooledEventArgs)
    Public Event CEServerBatchAppliedEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchAppliedEventArgs)
    Public Event CEServerBatchSpooledEvent(ByVal sender As Object, ByVal e As Microsoft.Synchronization.Data.DbBatchSpooledEventArgs)

#End Region

End Class
