' Stand-in for Microsoft Sync Framework's scope and table descriptions (DbSyncScopeDescription,
' DbSyncTableDescription, DbSyncCreationOption in Microsoft.Synchronization.Data).
Imports System.Collections.Generic

Namespace Microsoft.Synchronization.Data

#Region " DbSyncCreationOption "

    ''' <summary>
    ''' Whether provisioning creates the described tables.
    ''' </summary>
    Public Enum DbSyncCreationOption
        ''' <summary>Create each described table that does not exist yet.</summary>
        Create = 1
    End Enum

#End Region

#Region " DbSyncScopeDescription "

    ''' <summary>
    ''' A named scope: the tables synchronized together.
    ''' </summary>
    Public Class DbSyncScopeDescription

        Private m_strScopeName As String
        Private m_lstTables As New List(Of DbSyncTableDescription)

        ''' <summary>
        ''' An empty scope description; add tables with Tables.Add.
        ''' </summary>
        Public Sub New(ByVal strScopeName As String)
            m_strScopeName = strScopeName
        End Sub

        Friend ReadOnly Property ScopeName As String
            Get
                Return m_strScopeName
            End Get
        End Property

        ''' <summary>
        ''' The scope's tables, in the order they are synchronized.
        ''' </summary>
        Public ReadOnly Property Tables As List(Of DbSyncTableDescription)
            Get
                Return m_lstTables
            End Get
        End Property

    End Class

#End Region

#Region " DbSyncTableDescription "

    ''' <summary>
    ''' One table of a scope: its name and columns (see SqlSyncDescriptionBuilder.GetDescriptionForTable).
    ''' </summary>
    Public Class DbSyncTableDescription

        Private m_strTableName As String
        Private m_lstColumns As New List(Of DbSyncColumnDescription)

        Friend Sub New(ByVal strTableName As String)
            m_strTableName = strTableName
        End Sub

        Friend ReadOnly Property TableName As String
            Get
                Return m_strTableName
            End Get
        End Property

        Friend ReadOnly Property Columns As List(Of DbSyncColumnDescription)
            Get
                Return m_lstColumns
            End Get
        End Property

    End Class

#End Region

#Region " DbSyncColumnDescription "

    ''' <summary>
    ''' One column: name, .NET type, size and whether it is part of the primary key / nullable.
    ''' </summary>
    Friend Class DbSyncColumnDescription
        Friend ColumnName As String
        Friend DataType As Type
        Friend Size As Integer
        Friend Precision As Integer
        Friend Scale As Integer
        Friend IsPrimaryKey As Boolean
        Friend IsNullable As Boolean
    End Class

#End Region

#Region " DbSyncRowChange "

    ''' <summary>
    ''' A source row to insert into, or update in, the destination table.
    ''' </summary>
    Friend Class DbSyncRowChange
        Friend Table As DbSyncTableDescription
        Friend Values As Object()
        Friend IsInsert As Boolean
    End Class

#End Region

End Namespace
