' Stand-in for SQL Server's client (System.Data.SqlClient): SQL Server can't be had here, so these types are
' backed by SQLite through Mono.Data.Sqlite. This file turns the T-SQL the project uses into SQLite SQL and
' converts values between .NET and SQLite.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' T-SQL to SQLite: splits a batch into statements and rewrites the SQL Server syntax the project's SQL uses.
    ''' </summary>
    Friend NotInheritable Class SqlDialect
        ''' <summary>
        ''' Parameters of type DateTime are written to SQLite as text in this layout, with whole
        ''' seconds, so the fraction of a second that a SQL Server datetime keeps is lost.
        ''' </summary>
        Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

        Private Shared ReadOnly DateFormats As String() = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd'T'HH:mm:ss",
            "yyyy-MM-dd'T'HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd"}

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(GetDateFunction))
            SqliteFunction.RegisterFunction(GetType(LenFunction))
            SqliteFunction.RegisterFunction(GetType(ConvertFunction))
            SqliteFunction.RegisterFunction(GetType(DateAddFunction))
            SqliteFunction.RegisterFunction(GetType(CastDateFunction))
            SqliteFunction.RegisterFunction(GetType(CastDateTimeFunction))
        End Sub

        ''' <summary>Registers the SQL Server functions (runs the shared constructor once).</summary>
        Public Shared Sub Register()
        End Sub

        ''' <summary>The statements of a batch, each rewritten for SQLite.</summary>
        Public Shared Function Translate(ByVal pSql As String) As List(Of String)
            Dim Result As New List(Of String)
            For Each S As String In Split(pSql)
                Result.Add(TranslateStatement(S))
            Next
            Return Result
        End Function

        ' 0 = code, 1 = inside a '...' literal, 2 = inside [name], "name" or a comment
        Private Shared Function Scan(ByVal pSql As String) As Byte()
            Dim Mask(pSql.Length - 1) As Byte
            Dim i As Integer = 0
            While i < pSql.Length
                Dim C As Char = pSql(i)
                Dim Kind As Byte = 0
                Dim EndAt As Integer = i
                If C = "'"c Then
                    Kind = 1
                    EndAt = pSql.IndexOf("'"c, i + 1)
                    While EndAt >= 0 AndAlso EndAt + 1 < pSql.Length AndAlso pSql(EndAt + 1) = "'"c
                        EndAt = pSql.IndexOf("'"c, EndAt + 2)
                    End While
                ElseIf C = "["c Then
                    Kind = 2
                    EndAt = pSql.IndexOf("]"c, i + 1)
                ElseIf C = """"c Then
                    Kind = 2
                    EndAt = pSql.IndexOf(""""c, i + 1)
                ElseIf C = "-"c AndAlso i + 1 < pSql.Length AndAlso pSql(i + 1) = "-"c Then
                    Kind = 2
                    EndAt = pSql.IndexOf(ControlChars.Lf, i)
                ElseIf C = "/"c AndAlso i + 1 < pSql.Length AndAlso pSql(i + 1) = "*"c Then
                    Kind = 2
                    EndAt = pSql.IndexOf("*/", i + 2)
                    If EndAt >= 0 Then EndAt += 1
                End If
                If EndAt < 0 Then EndAt = pSql.Length - 1
                For j As Integer = i To EndAt
                    Mask(j) = Kind
                Next
                i = EndAt + 1
            End While
            Return Mask
        End Function

        Private Shared Function Split(ByVal pSql As String) As List(Of String)
            Dim Result As New List(Of String)
            Dim Mask As Byte() = Scan(pSql)
            Dim Start As Integer = 0
            For i As Integer = 0 To pSql.Length
                If i = pSql.Length OrElse (pSql(i) = ";"c AndAlso Mask(i) = 0) Then
                    Dim S As String = pSql.Substring(Start, i - Start)
                    Dim HasCode As Boolean = False
                    For j As Integer = Start To i - 1
                        If Mask(j) <> 2 AndAlso Not Char.IsWhiteSpace(pSql(j)) Then HasCode = True
                    Next
                    If HasCode Then Result.Add(S)
                    Start = i + 1
                End If
            Next
            Return Result
        End Function

        ' Replaces the matches of a pattern that start in code (not in literals, names or comments).
        Private Shared Function ReplaceInCode(ByVal pSql As String, ByVal pPattern As String, ByVal pReplacement As String) As String
            Dim Mask As Byte() = Scan(pSql)
            Dim Found As MatchCollection = Regex.Matches(pSql, pPattern, RegexOptions.IgnoreCase)
            For k As Integer = Found.Count - 1 To 0 Step -1
                Dim M As Match = Found(k)
                If Mask(M.Index) = 0 Then pSql = pSql.Substring(0, M.Index) & M.Result(pReplacement) & pSql.Substring(M.Index + M.Length)
            Next
            Return pSql
        End Function

        Private Shared Function TranslateStatement(ByVal pSql As String) As String
            Dim Limit As String = Nothing

            ' TRUNCATE TABLE [x] -> DELETE FROM [x]
            pSql = ReplaceInCode(pSql, "^\s*TRUNCATE\s+TABLE\b", "DELETE FROM")

            ' SELECT [DISTINCT] TOP n ... -> SELECT [DISTINCT] ... LIMIT n (at the end of the statement)
            Dim Top As Match = Regex.Match(pSql, "^(\s*SELECT\s+(DISTINCT\s+)?)TOP\s*\(?\s*(\d+)\s*\)?", RegexOptions.IgnoreCase)
            ' Only a TOP at the very start of the statement is moved to a trailing LIMIT; a TOP in
            ' a subquery, or one with PERCENT or a variable, stays as written, and SQLite has no
            ' TOP.
            If Top.Success Then
                Limit = Top.Groups(3).Value
                pSql = Top.Groups(1).Value & pSql.Substring(Top.Length)
            End If

            pSql = ReplaceInCode(pSql, "\bISNULL\s*\(", "ifnull(")
            pSql = ReplaceInCode(pSql, "\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()")
            ' Only day units of DATEADD are rewritten; DATEADD with a month, hour or other unit
            ' reaches SQLite unchanged, and no function of that name is registered.
            pSql = ReplaceInCode(pSql, "\bDATEADD\s*\(\s*(dd|d|day)\s*,", "SQLSRV_DATEADD('dd',")
            ' The varchar length is dropped, so unlike SQL Server the result is never cut to n
            ' characters.
            pSql = ReplaceInCode(pSql, "\bCONVERT\s*\(\s*n?varchar\s*(\(\s*(\d+|max)\s*\))?\s*,", "SQLSRV_CONVERT(")
            pSql = RewriteCasts(pSql)
            pSql = RewritePlus(pSql)

            If Limit IsNot Nothing Then pSql = pSql.TrimEnd() & ControlChars.Lf & "LIMIT " & Limit
            Return pSql
        End Function

        ' CAST(x AS DATE) -> SQLSRV_DATE(x), CAST(x AS DATETIME) -> SQLSRV_DATETIME(x); other CASTs stay.
        Private Shared Function RewriteCasts(ByVal pSql As String) As String
            Dim Start As Integer = 0
            Do
                ' CAST to a type other than a date type is left to SQLite's own CAST, which
                ' ignores a varchar length where SQL Server would cut the text.
                Dim M As Match = Regex.Match(pSql.Substring(Start), "\bCAST\s*\(", RegexOptions.IgnoreCase)
                If Not M.Success Then Return pSql
                Dim At As Integer = Start + M.Index
                Dim Mask As Byte() = Scan(pSql)
                Dim Open As Integer = At + M.Length - 1
                Dim Depth As Integer = 1
                Dim AsAt As Integer = -1
                Dim Close As Integer = -1
                If Mask(At) = 0 Then
                    For i As Integer = Open + 1 To pSql.Length - 1
                        If Mask(i) <> 0 Then Continue For
                        If pSql(i) = "("c Then Depth += 1
                        If pSql(i) = ")"c Then Depth -= 1
                        If Depth = 0 Then
                            Close = i
                            Exit For
                        End If
                        If Depth = 1 AndAlso i + 2 < pSql.Length AndAlso String.Compare(pSql.Substring(i, 2), "AS", True) = 0 _
                            AndAlso (Char.IsWhiteSpace(pSql(i - 1)) OrElse pSql(i - 1) = ")"c) AndAlso Char.IsWhiteSpace(pSql(i + 2)) Then AsAt = i
                    Next
                End If
                Dim Fn As String = Nothing
                If Close > 0 AndAlso AsAt > 0 Then
                    Select Case pSql.Substring(AsAt + 2, Close - AsAt - 2).Trim().ToUpperInvariant()
                        Case "DATE"
                            Fn = "SQLSRV_DATE("
                        Case "DATETIME", "DATETIME2", "SMALLDATETIME"
                            Fn = "SQLSRV_DATETIME("
                    End Select
                End If
                If Fn Is Nothing Then
                    Start = At + 1
                Else
                    pSql = pSql.Substring(0, At) & Fn & pSql.Substring(Open + 1, AsAt - Open - 1).TrimEnd() & ")" & pSql.Substring(Close + 1)
                    Start = At
                End If
            Loop
        End Function

        ' String concatenation: a + next to a '...' literal becomes ||.
        Private Shared Function RewritePlus(ByVal pSql As String) As String
            Dim Mask As Byte() = Scan(pSql)
            Dim Chars As Char() = pSql.ToCharArray()
            Dim PlusPositions As New List(Of Integer)
            For i As Integer = 0 To Chars.Length - 1
                If Chars(i) <> "+"c OrElse Mask(i) <> 0 Then Continue For
                Dim p As Integer = i - 1
                While p >= 0 AndAlso Char.IsWhiteSpace(Chars(p))
                    p -= 1
                End While
                Dim n As Integer = i + 1
                While n < Chars.Length AndAlso Char.IsWhiteSpace(Chars(n))
                    n += 1
                End While
                If (p >= 0 AndAlso Mask(p) = 1) OrElse (n < Chars.Length AndAlso Mask(n) = 1) Then PlusPositions.Add(i)
            Next
            For k As Integer = PlusPositions.Count - 1 To 0 Step -1
                pSql = pSql.Substring(0, PlusPositions(k)) & "||" & pSql.Substring(PlusPositions(k) + 1)
            Next
            Return pSql
        End Function

        ''' <summary>A date from a stored or given value, or Nothing when it is not one.</summary>
        Public Shared Function ToDate(ByVal pValue As Object) As Date?
            If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then Return Nothing
            If TypeOf pValue Is Date Then Return CDate(pValue)
            Dim S As String = Convert.ToString(pValue, CultureInfo.InvariantCulture).Trim()
            Dim D As Date
            If Date.TryParseExact(S, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then Return D
            If Date.TryParse(S, CultureInfo.CurrentCulture, DateTimeStyles.None, D) Then Return D
            If Date.TryParse(S, CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then Return D
            Return Nothing
        End Function

        Public Shared Function DateText(ByVal pValue As Date) As String
            Return pValue.ToString(DateFormat, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The value to hand to SQLite for a parameter of the given SqlDbType.</summary>
        Public Shared Function ToDbValue(ByVal pValue As Object, ByVal pType As SqlDbType) As Object
            If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then Return DBNull.Value
            Try
                Select Case pType
                    Case SqlDbType.DateTime
                        Dim D As Date? = ToDate(pValue)
                        If D.HasValue Then Return DateText(D.Value)
                    Case SqlDbType.Int
                        Return Convert.ToInt32(pValue, CultureInfo.InvariantCulture)
                    Case SqlDbType.Decimal, SqlDbType.Float
                        ' Decimal parameters become doubles, so values beyond about 15 significant
                        ' digits lose the exactness a SQL Server decimal keeps.
                        Return Convert.ToDouble(pValue, CultureInfo.InvariantCulture)
                    Case SqlDbType.VarChar
                        If TypeOf pValue Is Date Then Return DateText(CDate(pValue))
                        Return Convert.ToString(pValue, CultureInfo.InvariantCulture)
                End Select
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            End Try
            If TypeOf pValue Is Date Then Return DateText(CDate(pValue))
            If TypeOf pValue Is Decimal Then Return Convert.ToDouble(pValue)
            Return pValue
        End Function

        ''' <summary>The SqlDbType that fits a column's declared SQLite type (VarChar when unknown).</summary>
        Public Shared Function TypeOfDeclared(ByVal pDeclared As String) As SqlDbType
            Dim T As String = If(pDeclared, "").ToUpperInvariant()
            If T.Contains("CHAR") OrElse T.Contains("TEXT") Then Return SqlDbType.VarChar
            If T.Contains("DATE") OrElse T.Contains("TIME") Then Return SqlDbType.DateTime
            If T.Contains("INT") Then Return SqlDbType.Int
            If T.Contains("DEC") OrElse T.Contains("NUMERIC") OrElse T.Contains("MONEY") Then Return SqlDbType.Decimal
            If T.Contains("FLOAT") OrElse T.Contains("REAL") OrElse T.Contains("DOUB") Then Return SqlDbType.Float
            Return SqlDbType.Variant
        End Function

        ''' <summary>Column i of the current row, typed by the column's declared type as SQL Server would return it.</summary>
        Public Shared Function ReadValue(ByVal pReader As SqliteDataReader, ByVal i As Integer) As Object
            If pReader.IsDBNull(i) Then Return DBNull.Value
            Dim Raw As Object
            Try
                Raw = pReader.GetValue(i)
            Catch ex As FormatException
                Raw = pReader.GetString(i) ' text that Mono.Data.Sqlite can't read as the declared type
            End Try
            Try
                Select Case TypeOfDeclared(pReader.GetDataTypeName(i))
                    Case SqlDbType.VarChar
                        If TypeOf Raw Is Date Then Return DateText(CDate(Raw))
                        Return Convert.ToString(Raw, CultureInfo.InvariantCulture)
                    Case SqlDbType.DateTime
                        Dim D As Date? = ToDate(Raw)
                        If D.HasValue Then Return D.Value
                    Case SqlDbType.Int
                        Dim L As Long = Convert.ToInt64(Raw, CultureInfo.InvariantCulture)
                        If L >= Integer.MinValue AndAlso L <= Integer.MaxValue Then Return CInt(L)
                        Return L
                    Case SqlDbType.Decimal
                        Return Convert.ToDecimal(Raw, CultureInfo.InvariantCulture)
                    Case SqlDbType.Float
                        Return Convert.ToDouble(Raw, CultureInfo.InvariantCulture)
                    Case Else
                        If TypeOf Raw Is Long AndAlso CLng(Raw) >= Integer.MinValue AndAlso CLng(Raw) <= Integer.MaxValue Then Return CInt(Raw)
                End Select
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            End Try
            Return Raw
        End Function
    End Class

    ''' <summary>GETDATE(): local now.</summary>
    <SqliteFunction(Name:="GETDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class GetDateFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' Gives text with whole seconds, where SQL Server's GETDATE gives a datetime with
            ' milliseconds.
            Return SqlDialect.DateText(Date.Now)
        End Function
    End Class

    ''' <summary>LEN(x): length without trailing blanks.</summary>
    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class LenFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return Convert.ToString(args(0), CultureInfo.InvariantCulture).TrimEnd(" "c).Length
        End Function
    End Class

    ''' <summary>CONVERT(varchar(n), x, style) with styles 112 (yyyyMMdd) and 126 (ISO 8601).</summary>
    <SqliteFunction(Name:="SQLSRV_CONVERT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class ConvertFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Dim D As Date? = SqlDialect.ToDate(args(0))
            Dim Style As String = If(args.Length > 1, Convert.ToString(args(1), CultureInfo.InvariantCulture), "")
            If D.HasValue AndAlso Style = "112" Then Return D.Value.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
            If D.HasValue AndAlso Style = "126" Then
                Return D.Value.ToString(If(D.Value.Millisecond = 0, "yyyy-MM-dd'T'HH:mm:ss", "yyyy-MM-dd'T'HH:mm:ss.fff"), CultureInfo.InvariantCulture)
            End If
            ' For a date, any style other than 112 or 126, or no style, gives the value's text as
            ' stored, where SQL Server lays the date out by the style.
            Return Convert.ToString(args(0), CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>DATEADD(DD, n, x).</summary>
    <SqliteFunction(Name:="SQLSRV_DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class DateAddFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim D As Date? = SqlDialect.ToDate(args(2))
            If Not D.HasValue OrElse args(1) Is Nothing OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
            ' SQL Server's DATEADD drops the fraction of n, but AddDays keeps it, so 1.5 adds a
            ' day and twelve hours; the result is text, not a datetime.
            Return SqlDialect.DateText(D.Value.AddDays(Convert.ToDouble(args(1), CultureInfo.InvariantCulture)))
        End Function
    End Class

    ''' <summary>CAST(x AS DATE): midnight of x.</summary>
    <SqliteFunction(Name:="SQLSRV_DATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class CastDateFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim D As Date? = SqlDialect.ToDate(args(0))
            If Not D.HasValue Then Return DBNull.Value
            ' The result is text ending in 00:00:00, where SQL Server's date type has no time
            ' part.
            Return SqlDialect.DateText(D.Value.Date)
        End Function
    End Class

    ''' <summary>CAST(x AS DATETIME).</summary>
    <SqliteFunction(Name:="SQLSRV_DATETIME", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class CastDateTimeFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim D As Date? = SqlDialect.ToDate(args(0))
            If Not D.HasValue Then Return DBNull.Value
            Return SqlDialect.DateText(D.Value)
        End Function
    End Class

End Namespace
