' Stand-in for Microsoft SQL Server: the T-SQL side. Splits a batch into statements and rewrites
' the T-SQL that the program sends into SQL that SQLite accepts.

Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' One statement of a batch: its first keyword (upper case) and its tokens.
''' </summary>
Friend Class clsStatement
    Public strKeyword As String
    Public lstTokens As New List(Of clsSqlText.clsToken)
End Class

''' <summary>
''' Tokenises T-SQL, splits batches and translates statements for SQLite.
''' </summary>
Friend NotInheritable Class clsSqlText

#Region "Tokens"

    Public Const TK_SPACE As Integer = 0    ' white space and comments
    Public Const TK_WORD As Integer = 1     ' keywords, plain names, numbers, @parameters
    Public Const TK_STRING As Integer = 2   ' 'literal' (an N prefix is dropped)
    Public Const TK_NAME As Integer = 3     ' [bracketed] or "quoted" names
    Public Const TK_SYMBOL As Integer = 4   ' any other single character

    ''' <summary>
    ''' One piece of SQL text.
    ''' </summary>
    Friend Class clsToken
        Public intKind As Integer
        Public strText As String
    End Class

    ''' <summary>
    ''' Cuts strSql into tokens. Joining the token texts gives strSql back, less the N of N'...'.
    ''' </summary>
    Public Shared Function Tokenise(ByVal strSql As String) As List(Of clsToken)
        Dim lstTokens As New List(Of clsToken)
        Dim intPos As Integer = 0
        Dim intLength As Integer = strSql.Length
        While intPos < intLength
            Dim chrFirst As Char = strSql(intPos)
            Dim intEnd As Integer = intPos + 1
            Dim intKind As Integer = TK_SYMBOL
            If Char.IsWhiteSpace(chrFirst) Then
                While intEnd < intLength AndAlso Char.IsWhiteSpace(strSql(intEnd))
                    intEnd += 1
                End While
                intKind = TK_SPACE
            ElseIf chrFirst = "-"c AndAlso intEnd < intLength AndAlso strSql(intEnd) = "-"c Then
                intEnd = strSql.IndexOf(vbLf, intPos)
                If intEnd < 0 Then intEnd = intLength
                intKind = TK_SPACE
            ElseIf chrFirst = "/"c AndAlso intEnd < intLength AndAlso strSql(intEnd) = "*"c Then
                intEnd = strSql.IndexOf("*/", intPos + 2)
                intEnd = If(intEnd < 0, intLength, intEnd + 2)
                intKind = TK_SPACE
            ElseIf chrFirst = "'"c Then
                intEnd = EndOfQuoted(strSql, intPos, "'"c)
                intKind = TK_STRING
            ElseIf chrFirst = "["c Then
                intEnd = EndOfQuoted(strSql, intPos, "]"c)
                intKind = TK_NAME
            ElseIf chrFirst = """"c Then
                intEnd = EndOfQuoted(strSql, intPos, """"c)
                intKind = TK_NAME
            ElseIf IsWordChar(chrFirst) Then
                While intEnd < intLength AndAlso IsWordChar(strSql(intEnd))
                    intEnd += 1
                End While
                intKind = TK_WORD
                ' N'...' is a Unicode literal; SQLite strings are Unicode already, so the N goes
                If intEnd = intPos + 1 AndAlso (chrFirst = "N"c OrElse chrFirst = "n"c) AndAlso intEnd < intLength AndAlso strSql(intEnd) = "'"c Then
                    intPos = intEnd
                    intEnd = EndOfQuoted(strSql, intPos, "'"c)
                    intKind = TK_STRING
                End If
            End If
            lstTokens.Add(New clsToken With {.intKind = intKind, .strText = strSql.Substring(intPos, intEnd - intPos)})
            intPos = intEnd
        End While
        Return lstTokens
    End Function

    Private Shared Function IsWordChar(ByVal chr As Char) As Boolean
        Return Char.IsLetterOrDigit(chr) OrElse chr = "_"c OrElse chr = "@"c OrElse chr = "#"c OrElse chr = "$"c
    End Function

    ''' <summary>
    ''' Index just after the closing character; a doubled closing character stays inside.
    ''' </summary>
    Private Shared Function EndOfQuoted(ByVal strSql As String, ByVal intStart As Integer, ByVal chrClose As Char) As Integer
        Dim intPos As Integer = intStart + 1
        While intPos < strSql.Length
            If strSql(intPos) = chrClose Then
                If intPos + 1 < strSql.Length AndAlso strSql(intPos + 1) = chrClose Then
                    intPos += 2
                    Continue While
                End If
                Return intPos + 1
            End If
            intPos += 1
        End While
        Return strSql.Length
    End Function

#End Region

#Region "Splitting"

    ''' <summary>
    ''' Splits a batch into statements. A statement ends at a semicolon, or where a keyword that
    ''' can only begin a new statement follows at the outer bracket level (T-SQL needs no
    ''' separator between statements).
    ''' </summary>
    Public Shared Function SplitStatements(ByVal strSql As String) As List(Of clsStatement)
        Dim lstStatements As New List(Of clsStatement)
        Dim stmCurrent As New clsStatement With {.strKeyword = ""}
        Dim intDepth As Integer = 0
        Dim strPrevious As String = ""

        For Each tkToken As clsToken In Tokenise(strSql)
            Dim strWord As String = If(tkToken.intKind = TK_WORD, tkToken.strText.ToUpperInvariant(), "")
            Dim blnSymbol As Boolean = (tkToken.intKind = TK_SYMBOL)

            If blnSymbol AndAlso tkToken.strText = ";" AndAlso intDepth = 0 Then
                If stmCurrent.strKeyword <> "" Then lstStatements.Add(stmCurrent)
                stmCurrent = New clsStatement With {.strKeyword = ""}
                strPrevious = ""
                Continue For
            End If
            If intDepth = 0 AndAlso stmCurrent.strKeyword <> "" AndAlso BeginsStatement(strWord, stmCurrent.strKeyword, strPrevious) Then
                lstStatements.Add(stmCurrent)
                stmCurrent = New clsStatement With {.strKeyword = ""}
            End If

            If blnSymbol AndAlso tkToken.strText = "(" Then intDepth += 1
            If blnSymbol AndAlso tkToken.strText = ")" AndAlso intDepth > 0 Then intDepth -= 1
            stmCurrent.lstTokens.Add(tkToken)
            If tkToken.intKind <> TK_SPACE Then
                If stmCurrent.strKeyword = "" Then stmCurrent.strKeyword = If(strWord <> "", strWord, tkToken.strText)
                strPrevious = strWord
            End If
        Next
        If stmCurrent.strKeyword <> "" Then lstStatements.Add(stmCurrent)
        Return lstStatements
    End Function

    ''' <summary>
    ''' True when strWord starts a new statement after a statement that began with strFirst.
    ''' </summary>
    Private Shared Function BeginsStatement(ByVal strWord As String, ByVal strFirst As String, ByVal strPrevious As String) As Boolean
        Dim blnDefinition As Boolean = (strFirst = "CREATE" OrElse strFirst = "ALTER")
        Select Case strWord
            Case "SELECT"
                ' INSERT ... SELECT, CREATE VIEW ... AS SELECT, ... UNION SELECT
                Return Not (strFirst = "INSERT" OrElse blnDefinition OrElse strPrevious = "UNION" OrElse strPrevious = "ALL" OrElse strPrevious = "EXCEPT" OrElse strPrevious = "INTERSECT")
            Case "SET"
                ' UPDATE ... SET, ON DELETE SET NULL
                Return Not (strFirst = "UPDATE" OrElse blnDefinition)
            Case "INSERT", "UPDATE", "DELETE"
                ' ON DELETE / ON UPDATE in a table definition
                Return Not blnDefinition
            Case "CREATE", "DROP", "ALTER", "BEGIN", "COMMIT", "ROLLBACK"
                Return True
        End Select
        Return False
    End Function

#End Region

#Region "Translation"

    Private Shared ReadOnly s_astrTextTypes() As String = {"CHAR", "VARCHAR", "NCHAR", "NVARCHAR", "TEXT", "NTEXT"}
    Private Shared ReadOnly s_rxGuid As New Regex("^'[0-9a-fA-F]{8}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{4}-[0-9a-fA-F]{12}'$")

    ''' <summary>
    ''' The statement as SQLite text. GUID literals are written in the stored (upper case) form;
    ''' in CREATE/ALTER, (max) sizes become (-1), CLUSTERED/NONCLUSTERED are dropped and
    ''' character columns compare without case, as under SQL Server's default collation.
    ''' </summary>
    Public Shared Function ToSqlite(ByVal stmStatement As clsStatement) As String
        Dim sbSql As New StringBuilder
        Dim lstTokens As List(Of clsToken) = stmStatement.lstTokens
        Dim blnDefinition As Boolean = (stmStatement.strKeyword = "CREATE" OrElse stmStatement.strKeyword = "ALTER")
        Dim intPreviousKind As Integer = TK_SYMBOL
        Dim intIndex As Integer = 0

        While intIndex < lstTokens.Count
            Dim tkToken As clsToken = lstTokens(intIndex)
            Dim strUpper As String = tkToken.strText.ToUpperInvariant()
            If tkToken.intKind = TK_STRING AndAlso s_rxGuid.IsMatch(tkToken.strText) Then
                sbSql.Append(strUpper)
            ElseIf blnDefinition AndAlso tkToken.intKind = TK_WORD AndAlso (strUpper = "CLUSTERED" OrElse strUpper = "NONCLUSTERED") Then
                ' SQLite has no clustered indexes
            ElseIf blnDefinition AndAlso tkToken.intKind = TK_WORD AndAlso (intPreviousKind = TK_WORD OrElse intPreviousKind = TK_NAME) _
                    AndAlso (Array.IndexOf(s_astrTextTypes, strUpper) >= 0 OrElse strUpper.EndsWith("BINARY")) Then
                ' A character or binary column type, with its (size) if any
                sbSql.Append(tkToken.strText)
                Dim intNext As Integer = intIndex + 1
                While intNext < lstTokens.Count AndAlso lstTokens(intNext).intKind = TK_SPACE
                    intNext += 1
                End While
                If intNext < lstTokens.Count AndAlso lstTokens(intNext).strText = "(" Then
                    Do
                        intIndex += 1
                        sbSql.Append(If(lstTokens(intIndex).strText.ToUpperInvariant() = "MAX", "-1", lstTokens(intIndex).strText))
                    Loop Until lstTokens(intIndex).strText = ")" OrElse intIndex = lstTokens.Count - 1
                End If
                If Not strUpper.EndsWith("BINARY") Then sbSql.Append(" COLLATE NOCASE")
            Else
                sbSql.Append(tkToken.strText)
            End If
            If tkToken.intKind <> TK_SPACE Then intPreviousKind = tkToken.intKind
            intIndex += 1
        End While
        Return sbSql.ToString()
    End Function

#End Region

End Class
