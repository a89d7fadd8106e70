''' Stand-in for Primeworks.DesktopSqlCe (desktop access to a SQL Server CE database on a docked
''' device). The licence check stays in force: this stand-in holds no valid licence key, so
''' SqlCeConnection.Open always refuses, and every other call on a connection that is not open
''' refuses too. It does no database work.
Imports System
Imports System.Data

Namespace Primeworks.DesktopSqlCe

    ''' <summary>
    ''' Error raised by the DesktopSqlCe classes.
    ''' </summary>
    Public Class SqlCeException
        Inherits ApplicationException

        Public Sub New(ByVal strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class

    ''' <summary>
    ''' Licensee name and key handed to a connection.
    ''' </summary>
    Public Class License

        Private ReadOnly m_strLicensee As String
        Private ReadOnly m_strKey As String

        Public Sub New(ByVal strLicensee As String, ByVal strKey As String)
            m_strLicensee = strLicensee
            m_strKey = strKey
        End Sub

    End Class

    ''' <summary>
    ''' Connection to a device database. Open refuses: no licence is valid for this stand-in.
    ''' </summary>
    Public Class SqlCeConnection

#Region " Fields "

        Private ReadOnly m_strConnectionString As String
        Private m_objLicense As License
        Private m_blnOpen As Boolean = False
        Private ReadOnly m_objDatabase As SqlCeDatabase

#End Region

        Public Sub New(ByVal strConnectionString As String)
            m_strConnectionString = strConnectionString
            m_objDatabase = New SqlCeDatabase(Me)
        End Sub

        ''' <summary>Licence used when opening.</summary>
        Public Property License() As License
            Get
                Return m_objLicense
            End Get
            Set(ByVal value As License)
                m_objLicense = value
            End Set
        End Property

        ''' <summary>The database behind this connection.</summary>
        Public ReadOnly Property SqlCeDatabase() As SqlCeDatabase
            Get
                Return m_objDatabase
            End Get
        End Property

        ''' <summary>
        ''' Always refuses with a SqlCeException: the licence is not valid.
        ''' </summary>
        Public Sub Open()
            Throw New SqlCeException("The DesktopSqlCe licence is not valid; the connection cannot be opened.")
        End Sub

        ''' <summary>Closes the connection; does nothing when it is not open.</summary>
        Public Sub Close()
            m_blnOpen = False
        End Sub

        Public Sub Dispose()
            Close()
        End Sub

        ''' <summary>
        ''' Throws a SqlCeException unless the connection is open.
        ''' </summary>
        Friend Shared Sub CheckOpen(ByVal objConn As SqlCeConnection)
            If objConn Is Nothing OrElse Not objConn.m_blnOpen Then
                Throw New SqlCeException("The connection is not open.")
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Database reached through a connection.
    ''' </summary>
    Public Class SqlCeDatabase

        Private ReadOnly m_objConn As SqlCeConnection

        Friend Sub New(ByVal objConn As SqlCeConnection)
            m_objConn = objConn
        End Sub

        Public Sub LoadSchema()
            CheckOpen()
        End Sub

        Public Sub Open()
            CheckOpen()
        End Sub

        ''' <summary>Does nothing when not open.</summary>
        Public Sub Close()
        End Sub

        Friend Sub CheckOpen()
            SqlCeConnection.CheckOpen(m_objConn)
        End Sub

    End Class

    ''' <summary>
    ''' Fills tables from a SELECT on an open connection.
    ''' </summary>
    Public Class SqlCeDataAdapter

        Private ReadOnly m_strSql As String
        Private ReadOnly m_objConn As SqlCeConnection

        Public Sub New(ByVal strSql As String, ByVal objConn As SqlCeConnection)
            m_strSql = strSql
            m_objConn = objConn
        End Sub

        Public Function Fill(ByVal dtTable As DataTable) As Integer
            SqlCeConnection.CheckOpen(m_objConn)
            Return 0
        End Function

        Public Function Fill(ByVal dsDataSet As DataSet, ByVal strTableName As String) As Integer
            SqlCeConnection.CheckOpen(m_objConn)
            Return 0
        End Function

    End Class

    ''' <summary>
    ''' SQL statement run on an open connection.
    ''' </summary>
    Public Class SqlCeCommand

        Private m_strCommandText As String
        Private m_objConn As SqlCeConnection

        Public Property CommandText() As String
            Get
                Return m_strCommandText
            End Get
            Set(ByVal value As String)
                m_strCommandText = value
            End Set
        End Property

        Public Property Connection() As SqlCeConnection
            Get
                Return m_objConn
            End Get
            Set(ByVal value As SqlCeConnection)
                m_objConn = value
            End Set
        End Property

        Public Function ExecuteNonQuery() As Integer
            SqlCeConnection.CheckOpen(m_objConn)
            Return 0
        End Function

        Public Function ExecuteScalar() As Object
            SqlCeConnection.CheckOpen(m_objConn)
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Bulk insert of a reader's rows into one table of an open database.
    ''' </summary>
    Public Class SqlCeBatchInsert

        Private ReadOnly m_objDatabase As SqlCeDatabase

        Public Sub New(ByVal objDatabase As SqlCeDatabase)
            m_objDatabase = objDatabase
        End Sub

        Public Sub Open(ByVal strTableName As String)
            m_objDatabase.CheckOpen()
        End Sub

        Public Sub Execute(ByVal objReader As IDataReader)
            m_objDatabase.CheckOpen()
        End Sub

        Public Sub Dispose()
        End Sub

    End Class

End Namespace
