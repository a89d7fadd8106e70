' Part of the Microsoft Sync Framework stand-in: the SQL shared by the SQL Server and the compact
' providers (scope bookkeeping, table descriptions, table creation, value comparison). Only
' bracketed names, @parameters and T-SQL type names are used, so the same statements run on the
' SQL Server connection and on the compact (SQLite) connection.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Globalization

Namespace Microsoft.Synchronization.Data

    Friend Module mdlSyncStore

        ''' <summary>
        ''' Bookkeeping table, one row per scope table: ScopeName, TableName, TableOrder.
        ''' </summary>
        Friend Const SCOPE_TABLE_NAME As String = "SyncScopeTables"

#Region " Connection helpers "

        ''' <summary>
        ''' Opens the connection if it is closed; True when it was opened here.
        ''' </summary>
        Friend Function OpenConnection(ByVal objConnection As IDbConnection) As Boolean
            If objConnection Is Nothing Then
                Throw New ApplicationException("The provider has no Connection.")
            End If
            If objConnection.State = ConnectionState.Open Then
                Return False
            End If
            objConnection.Open()
            Return True
        End Function

        Friend Sub CloseConnection(ByVal objConnection As IDbConnection, ByVal blnOpened As Boolean)
            If blnOpened Then
                objConnection.Close()
            End If
        End Sub

        Friend Function QuoteName(ByVal strName As String) As String
            Return "[" & strName.Replace("]", "]]") & "]"
        End Function

        Friend Sub AddParameter(ByVal objCommand As IDbCommand, ByVal strName As String, ByVal objValue As Object)
            Dim objParameter As IDbDataParameter = objCommand.CreateParameter()
            objParameter.ParameterName = strName
            If objValue Is Nothing Then
                objParameter.Value = DBNull.Value
            Else
                objParameter.Value = objValue
            End If
            objCommand.Parameters.Add(objParameter)
        End Sub

        Private Sub ExecuteNonQuery(ByVal objConnection As IDbConnection, ByVal strSql As String, ByVal ParamArray objNamesAndValues As Object())
            Using objCommand As IDbCommand = objConnection.CreateCommand()
                objCommand.CommandText = strSql
                For intIndex As Integer = 0 To objNamesAndValues.Length - 1 Step 2
                    AddParameter(objCommand, CStr(objNamesAndValues(intIndex)), objNamesAndValues(intIndex + 1))
                Next
                objCommand.ExecuteNonQuery()
            End Using
        End Sub

#End Region

#Region " Table schema "

        ''' <summary>
        ''' True when a plain SELECT on the table succeeds. (A failing KeyInfo/SchemaOnly SELECT is
        ''' avoided here: it can leave SET FMTONLY ON behind on the server session.)
        ''' </summary>
        Friend Function TableExists(ByVal objConnection As IDbConnection, ByVal strTableName As String) As Boolean
            Using objCommand As IDbCommand = objConnection.CreateCommand()
                objCommand.CommandText = "SELECT * FROM " & QuoteName(strTableName) & " WHERE 1 = 0"
                Try
                    Using objReader As IDataReader = objCommand.ExecuteReader()
                        Return True
                    End Using
                Catch ex As DbException
                    Return False
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Column schema of SELECT * FROM [table] (KeyInfo, SchemaOnly) of an existing table.
        ''' </summary>
        Private Function ReadSchemaTable(ByVal objConnection As IDbConnection, ByVal strTableName As String) As DataTable
            Using objCommand As IDbCommand = objConnection.CreateCommand()
                objCommand.CommandText = "SELECT * FROM " & QuoteName(strTableName)
                Using objReader As IDataReader = objCommand.ExecuteReader(CommandBehavior.KeyInfo Or CommandBehavior.SchemaOnly)
                    Return objReader.GetSchemaTable()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Columns, types, sizes, nullability and primary key of an existing table.
        ''' </summary>
        Friend Function DescribeTable(ByVal objConnection As IDbConnection, ByVal strTableName As String) As DbSyncTableDescription
            Dim blnOpened As Boolean = OpenConnection(objConnection)
            Try
                If Not TableExists(objConnection, strTableName) Then
                    Throw New ApplicationException("The table '" & strTableName & "' does not exist.")
                End If
                Dim dtSchema As DataTable = ReadSchemaTable(objConnection, strTableName)

                Dim objTable As New DbSyncTableDescription(strTableName)
                Dim blnHasKey As Boolean = False
                For Each drColumn As DataRow In dtSchema.Rows
                    If GetBoolean(drColumn, "IsHidden") Then
                        Continue For
                    End If
                    Dim objColumn As New DbSyncColumnDescription()
                    objColumn.ColumnName = CStr(drColumn("ColumnName"))
                    objColumn.DataType = CType(drColumn("DataType"), Type)
                    objColumn.Size = GetInteger(drColumn, "ColumnSize")
                    objColumn.Precision = GetInteger(drColumn, "NumericPrecision")
                    objColumn.Scale = GetInteger(drColumn, "NumericScale")
                    objColumn.IsPrimaryKey = GetBoolean(drColumn, "IsKey")
                    objColumn.IsNullable = GetBoolean(drColumn, "AllowDBNull")
                    blnHasKey = blnHasKey OrElse objColumn.IsPrimaryKey
                    objTable.Columns.Add(objColumn)
                Next

                If Not blnHasKey Then
                    Throw New ApplicationException("The table '" & strTableName & "' has no primary key and cannot be synchronized.")
                End If
                Return objTable
            Finally
                CloseConnection(objConnection, blnOpened)
            End Try
        End Function

        Private Function GetBoolean(ByVal drColumn As DataRow, ByVal strName As String) As Boolean
            If Not drColumn.Table.Columns.Contains(strName) OrElse IsDBNull(drColumn(strName)) Then
                Return False
            End If
            Return CBool(drColumn(strName))
        End Function

        Private Function GetInteger(ByVal drColumn As DataRow, ByVal strName As String) As Integer
            If Not drColumn.Table.Columns.Contains(strName) OrElse IsDBNull(drColumn(strName)) Then
                Return 0
            End If
            Return CInt(drColumn(strName))
        End Function

#End Region

#Region " Create table "

        ''' <summary>
        ''' T-SQL type name for a described column (SQLite / Mono.Data.Sqlite read these back as the
        ''' same .NET types).
        ''' </summary>
        Friend Function GetColumnTypeName(ByVal objColumn As DbSyncColumnDescription) As String
            Select Case objColumn.DataType.FullName
                Case "System.String"
                    If objColumn.Size > 0 AndAlso objColumn.Size <= 4000 Then
                        Return "nvarchar(" & objColumn.Size & ")"
                    End If
                    Return "ntext"
                Case "System.Guid"
                    Return "uniqueidentifier"
                Case "System.Boolean"
                    Return "bit"
                Case "System.DateTime"
                    Return "datetime"
                Case "System.Byte"
                    Return "tinyint"
                Case "System.Int16"
                    Return "smallint"
                Case "System.Int32"
                    Return "int"
                Case "System.Int64"
                    Return "bigint"
                Case "System.Single"
                    Return "real"
                Case "System.Double"
                    Return "float"
                Case "System.Decimal"
                    If objColumn.Precision > 0 AndAlso objColumn.Precision <= 38 Then
                        Return "decimal(" & objColumn.Precision & ", " & objColumn.Scale & ")"
                    End If
                    Return "decimal(18, 4)"
                Case "System.Byte[]"
                    If objColumn.Size > 0 AndAlso objColumn.Size <= 8000 Then
                        Return "varbinary(" & objColumn.Size & ")"
                    End If
                    Return "image"
                Case Else
                    Throw New ApplicationException("The column '" & objColumn.ColumnName & "' has a type that cannot be synchronized: " & objColumn.DataType.FullName)
            End Select
        End Function

        Friend Sub CreateTable(ByVal objConnection As IDbConnection, ByVal objTable As DbSyncTableDescription)
            Dim lstDefinitions As New List(Of String)
            Dim lstKeys As New List(Of String)

            For Each objColumn As DbSyncColumnDescription In objTable.Columns
                If objColumn.IsPrimaryKey Then
                    lstKeys.Add(QuoteName(objColumn.ColumnName))
                End If
            Next

            For Each objColumn As DbSyncColumnDescription In objTable.Columns
                Dim strDefinition As String = QuoteName(objColumn.ColumnName) & " " & GetColumnTypeName(objColumn)
                If objColumn.IsPrimaryKey OrElse Not objColumn.IsNullable Then
                    strDefinition &= " NOT NULL"
                Else
                    strDefinition &= " NULL"
                End If
                If objColumn.IsPrimaryKey AndAlso lstKeys.Count = 1 Then
                    strDefinition &= " PRIMARY KEY"
                End If
                lstDefinitions.Add(strDefinition)
            Next

            If lstKeys.Count > 1 Then
                lstDefinitions.Add("PRIMARY KEY (" & String.Join(", ", lstKeys.ToArray()) & ")")
            End If

            ExecuteNonQuery(objConnection, "CREATE TABLE " & QuoteName(objTable.TableName) & " (" & String.Join(", ", lstDefinitions.ToArray()) & ")")
        End Sub

#End Region

#Region " Scope bookkeeping "

        ''' <summary>
        ''' Table names recorded for the scope, in TableOrder; empty when the scope (or the
        ''' bookkeeping table) does not exist.
        ''' </summary>
        Private Function ReadScopeTableNames(ByVal objConnection As IDbConnection, ByVal strScopeName As String) As List(Of String)
            Dim lstOrders As New List(Of Integer)
            Dim lstNames As New List(Of String)

            If Not TableExists(objConnection, SCOPE_TABLE_NAME) Then
                Return lstNames
            End If

            Using objCommand As IDbCommand = objConnection.CreateCommand()
                objCommand.CommandText = "SELECT [TableName], [TableOrder] FROM " & QuoteName(SCOPE_TABLE_NAME) & " WHERE [ScopeName] = @ScopeName"
                AddParameter(objCommand, "@ScopeName", strScopeName)
                Using objReader As IDataReader = objCommand.ExecuteReader()
                    While objReader.Read()
                        ' Keep the list sorted by TableOrder.
                        Dim intOrder As Integer = Convert.ToInt32(objReader.GetValue(1))
                        Dim intPosition As Integer = lstOrders.Count
                        While intPosition > 0 AndAlso lstOrders(intPosition - 1) > intOrder
                            intPosition -= 1
                        End While
                        lstOrders.Insert(intPosition, intOrder)
                        lstNames.Insert(intPosition, CStr(objReader.GetValue(0)))
                    End While
                End Using
            End Using
            Return lstNames
        End Function

        Friend Function ScopeExists(ByVal objConnection As IDbConnection, ByVal strScopeName As String) As Boolean
            Dim blnOpened As Boolean = OpenConnection(objConnection)
            Try
                Return ReadScopeTableNames(objConnection, strScopeName).Count > 0
            Finally
                CloseConnection(objConnection, blnOpened)
            End Try
        End Function

        ''' <summary>
        ''' The recorded scope with each table described from the database behind objConnection.
        ''' </summary>
        Friend Function DescribeScope(ByVal objConnection As IDbConnection, ByVal strScopeName As String) As DbSyncScopeDescription
            Dim blnOpened As Boolean = OpenConnection(objConnection)
            Try
                Dim lstNames As List(Of String) = ReadScopeTableNames(objConnection, strScopeName)
                If lstNames.Count = 0 Then
                    Throw New ApplicationException("The scope '" & strScopeName & "' does not exist.")
                End If

                Dim objScope As New DbSyncScopeDescription(strScopeName)
                For Each strTableName As String In lstNames
                    objScope.Tables.Add(DescribeTable(objConnection, strTableName))
                Next
                Return objScope
            Finally
                CloseConnection(objConnection, blnOpened)
            End Try
        End Function

        ''' <summary>
        ''' Records the scope and its tables; with blnCreateTables, first creates every described
        ''' table that does not exist yet.
        ''' </summary>
        Friend Sub ApplyScope(ByVal objConnection As IDbConnection, ByVal objScope As DbSyncScopeDescription, ByVal blnCreateTables As Boolean)
            If objScope Is Nothing Then
                Throw New ApplicationException("PopulateFromScopeDescription must be called before Apply.")
            End If

            Dim blnOpened As Boolean = OpenConnection(objConnection)
            Try
                If ReadScopeTableNames(objConnection, objScope.ScopeName).Count > 0 Then
                    Throw New ApplicationException("The scope '" & objScope.ScopeName & "' already exists.")
                End If

                If blnCreateTables Then
                    For Each objTable As DbSyncTableDescription In objScope.Tables
                        If Not TableExists(objConnection, objTable.TableName) Then
                            CreateTable(objConnection, objTable)
                        End If
                    Next
                End If

                If Not TableExists(objConnection, SCOPE_TABLE_NAME) Then
                    ' The Sync Framework's own SQL provisioning keeps scope metadata in its
                    ' scope_info and scope_config tables and adds tracking tables, triggers and
                    ' stored procedures for each synchronized table. This stub creates only this
                    ' three-column bookkeeping table and adds nothing to the synchronized tables
                    ' themselves.
                    ExecuteNonQuery(objConnection, "CREATE TABLE " & QuoteName(SCOPE_TABLE_NAME) & _
                        " ([ScopeName] nvarchar(100) NOT NULL, [TableName] nvarchar(128) NOT NULL, [TableOrder] int NOT NULL)")
                End If

                For intIndex As Integer = 0 To objScope.Tables.Count - 1
                    ExecuteNonQuery(objConnection, "INSERT INTO " & QuoteName(SCOPE_TABLE_NAME) & _
                        " ([ScopeName], [TableName], [TableOrder]) VALUES (@ScopeName, @TableName, @TableOrder)", _
                        "@ScopeName", objScope.ScopeName, "@TableName", objScope.Tables(intIndex).TableName, "@TableOrder", intIndex)
                Next
            Finally
                CloseConnection(objConnection, blnOpened)
            End Try
        End Sub

#End Region

#Region " Values "

        ''' <summary>
        ''' Text form used to compare a value read from one database with one read from the other
        ''' (Nothing for NULL).
        ''' </summary>
        Friend Function NormalizeValue(ByVal objValue As Object) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then
                Return Nothing
            ElseIf TypeOf objValue Is Guid Then
                Return DirectCast(objValue, Guid).ToString("D")
            ElseIf TypeOf objValue Is DateTime Then
                Return DirectCast(objValue, DateTime).ToString("yyyy-MM-dd HH:mm:ss.fffffff", CultureInfo.InvariantCulture)
            ElseIf TypeOf objValue Is Boolean Then
                Return If(DirectCast(objValue, Boolean), "1", "0")
            ElseIf TypeOf objValue Is Byte() Then
                Return Convert.ToBase64String(DirectCast(objValue, Byte()))
            Else
                Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
            End If
        End Function

        ''' <summary>
        ''' Rough size in bytes of a row's values, used to size batches.
        ''' </summary>
        Friend Function GetRowSize(ByVal objValues As Object()) As Long
            Dim lngSize As Long = 16
            For Each objValue As Object In objValues
                If objValue Is Nothing OrElse IsDBNull(objValue) Then
                    lngSize += 1
                ElseIf TypeOf objValue Is String Then
                    lngSize += 2L * DirectCast(objValue, String).Length
                ElseIf TypeOf objValue Is Byte() Then
                    lngSize += DirectCast(objValue, Byte()).Length
                ElseIf TypeOf objValue Is Guid Then
                    lngSize += 16
                ElseIf TypeOf objValue Is Boolean Then
                    lngSize += 1
                Else
                    lngSize += 8
                End If
            Next
            Return lngSize
        End Function

#End Region

    End Module

End Namespace
