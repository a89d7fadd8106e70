' Stand-in for System.Data.SqlServerCe.SqlCeConnection (SQL Server Compact). Here a compact
' database file is an SQLite file, opened through Mono.Data.Sqlite.
Imports System.Data
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>
    ''' Connection to the compact database file named by "Data Source=..." in the connection string.
    ''' Guid values bound as parameters are stored as text (lower-case "D" format), so rows can also be
    ''' found with WHERE [ID]='guid-string'. The file must exist.
    ''' </summary>
    Public Class SqlCeConnection
        Inherits DbConnection

        Private m_strConnectionString As String
        Private m_objSqliteConnection As SqliteConnection

#Region " New "

        ''' <summary>
        ''' Creates a closed connection for a SQL Server Compact style connection string.
        ''' </summary>
        Public Sub New(ByVal strConnectionString As String)
            Me.ConnectionString = strConnectionString
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The connection string as given. Only its Data Source is used.
        ''' </summary>
        Public Overrides Property ConnectionString As String
            Get
                Return m_strConnectionString
            End Get
            Set(ByVal value As String)
                If m_objSqliteConnection IsNot Nothing Then
                    m_objSqliteConnection.Dispose()
                End If
                m_strConnectionString = value
                m_objSqliteConnection = New SqliteConnection(GetSqliteConnectionString(value))
            End Set
        End Property

        ''' <summary>
        ''' The database file path.
        ''' </summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim objBuilder As New DbConnectionStringBuilder()
                objBuilder.ConnectionString = m_strConnectionString
                If objBuilder.ContainsKey("Data Source") Then
                    Return CStr(objBuilder("Data Source"))
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Same as DataSource: a compact database is one file.
        ''' </summary>
        Public Overrides ReadOnly Property Database As String
            Get
                Return Me.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return m_objSqliteConnection.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return m_objSqliteConnection.State
            End Get
        End Property

#End Region

#Region " Open / Close "

        Public Overrides Sub Open()
            m_objSqliteConnection.Open()
        End Sub

        Public Overrides Sub Close()
            m_objSqliteConnection.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal strDatabaseName As String)
            Throw New ApplicationException("A compact database connection cannot change its database.")
        End Sub

#End Region

#Region " Commands / Transactions "

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return m_objSqliteConnection.CreateCommand()
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Return m_objSqliteConnection.BeginTransaction(isolationLevel)
        End Function

#End Region

#Region " Dispose "

        Protected Overrides Sub Dispose(ByVal blnDisposing As Boolean)
            If blnDisposing AndAlso m_objSqliteConnection IsNot Nothing Then
                m_objSqliteConnection.Dispose()
            End If
            MyBase.Dispose(blnDisposing)
        End Sub

#End Region

#Region " GetSqliteConnectionString "

        ''' <summary>
        ''' Keeps only the file path: other compact keys (Password, Max Database Size, ...) mean
        ''' nothing to SQLite.
        ''' </summary>
        Private Shared Function GetSqliteConnectionString(ByVal strConnectionString As String) As String
            Dim objBuilder As New DbConnectionStringBuilder()
            objBuilder.ConnectionString = strConnectionString
            If Not objBuilder.ContainsKey("Data Source") Then
                Throw New ApplicationException("The connection string has no Data Source: " & strConnectionString)
            End If

            Dim objSqlite As New DbConnectionStringBuilder()
            objSqlite("Data Source") = CStr(objBuilder("Data Source"))
            objSqlite("FailIfMissing") = "True"
            objSqlite("BinaryGUID") = "False"
            Return objSqlite.ConnectionString
        End Function

#End Region

    End Class

End Namespace
