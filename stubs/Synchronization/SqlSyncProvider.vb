' Stand-in for Microsoft Sync Framework's SQL Server classes (SqlSyncProvider,
' SqlSyncDescriptionBuilder, SqlSyncScopeProvisioning in Microsoft.Synchronization.Data.SqlServer).
' The scope is recorded in a bookkeeping table on the server; rows are compared by key.
Imports System.Data.SqlClient
Imports Microsoft.Synchronization.Data

Namespace Microsoft.Synchronization.Data.SqlServer

#Region " SqlSyncProvider "

    ''' <summary>
    ''' Provider for a SQL Server database: set ScopeName and Connection (a SqlConnection).
    ''' </summary>
    Public Class SqlSyncProvider
        Inherits RelationalSyncProvider

        Public Sub New()
        End Sub

    End Class

#End Region

#Region " SqlSyncDescriptionBuilder "

    ''' <summary>
    ''' Reads table and scope descriptions from a SQL Server database.
    ''' </summary>
    Public NotInheritable Class SqlSyncDescriptionBuilder

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Columns (name, type, size, nullability) and primary key of an existing table. The
        ''' connection may be closed; it is then opened and closed again.
        ''' </summary>
        Public Shared Function GetDescriptionForTable(ByVal strTableName As String, ByVal objConnection As SqlConnection) As DbSyncTableDescription
            Return mdlSyncStore.DescribeTable(objConnection, strTableName)
        End Function

        ''' <summary>
        ''' The tables of a scope provisioned on the server, described from the server's tables.
        ''' Throws when the scope does not exist.
        ''' </summary>
        Public Shared Function GetDescriptionForScope(ByVal strScopeName As String, ByVal objConnection As SqlConnection) As DbSyncScopeDescription
            Return mdlSyncStore.DescribeScope(objConnection, strScopeName)
        End Function

    End Class

#End Region

#Region " SqlSyncScopeProvisioning "

    ''' <summary>
    ''' Provisions a scope on a SQL Server database: records the scope and its tables in the
    ''' bookkeeping table (created on first use).
    ''' </summary>
    Public Class SqlSyncScopeProvisioning

        Private m_objConnection As SqlConnection
        Private m_objScope As DbSyncScopeDescription
        Private m_blnCreateTables As Boolean = False

        Public Sub New(ByVal objConnection As SqlConnection)
            m_objConnection = objConnection
        End Sub

        ''' <summary>
        ''' True when the scope has been provisioned on this database.
        ''' </summary>
        Public Function ScopeExists(ByVal strScopeName As String) As Boolean
            Return mdlSyncStore.ScopeExists(m_objConnection, strScopeName)
        End Function

        ''' <summary>
        ''' Sets the scope (name and tables) that Apply provisions.
        ''' </summary>
        Public Sub PopulateFromScopeDescription(ByVal objScope As DbSyncScopeDescription)
            m_objScope = objScope
        End Sub

        ''' <summary>
        ''' With Create, Apply creates the described tables that do not exist on the server.
        ''' </summary>
        Public Sub SetCreateTableDefault(ByVal enmOption As DbSyncCreationOption)
            m_blnCreateTables = (enmOption = DbSyncCreationOption.Create)
        End Sub

        ''' <summary>
        ''' Records the scope. Throws if it already exists.
        ''' </summary>
        Public Sub Apply()
            mdlSyncStore.ApplyScope(m_objConnection, m_objScope, m_blnCreateTables)
        End Sub

    End Class

#End Region

End Namespace
