' Stand-in for Microsoft Sync Framework's SQL Server Compact classes (SqlCeSyncProvider,
' SqlCeSyncScopeProvisioning in Microsoft.Synchronization.Data.SqlServerCe). The compact
' database is an SQLite file reached through System.Data.SqlServerCe.SqlCeConnection.
Imports System.Data.SqlServerCe
Imports Microsoft.Synchronization.Data

Namespace Microsoft.Synchronization.Data.SqlServerCe

#Region " SqlCeSyncProvider "

    ''' <summary>
    ''' Provider for a compact database: set ScopeName and Connection (a SqlCeConnection).
    ''' </summary>
    Public Class SqlCeSyncProvider
        Inherits RelationalSyncProvider

        Public Sub New()
        End Sub

    End Class

#End Region

#Region " SqlCeSyncScopeProvisioning "

    ''' <summary>
    ''' Provisions a scope in a compact database: creates each described table that is missing
    ''' (existing tables are used as they are) and records the scope.
    ''' </summary>
    Public Class SqlCeSyncScopeProvisioning

        Private m_objConnection As SqlCeConnection
        Private m_objScope As DbSyncScopeDescription

        Public Sub New(ByVal objConnection As SqlCeConnection)
            m_objConnection = objConnection
        End Sub

        ''' <summary>
        ''' True when the scope has been provisioned in this compact database.
        ''' </summary>
        Public Function ScopeExists(ByVal strScopeName As String) As Boolean
            Return mdlSyncStore.ScopeExists(m_objConnection, strScopeName)
        End Function

        ''' <summary>
        ''' Sets the scope (name and tables, e.g. from SqlSyncDescriptionBuilder.GetDescriptionForScope)
        ''' that Apply provisions.
        ''' </summary>
        Public Sub PopulateFromScopeDescription(ByVal objScope As DbSyncScopeDescription)
            m_objScope = objScope
        End Sub

        ''' <summary>
        ''' Creates the missing tables and records the scope. Throws if it already exists.
        ''' </summary>
        Public Sub Apply()
            mdlSyncStore.ApplyScope(m_objConnection, m_objScope, True)
        End Sub

    End Class

#End Region

End Namespace
