' Stand-in for the local SQL Server: runs the SQL Server text on SQLite (MELA main, MELA_DOC attached)
Imports System.Globalization
Imports System.Reflection

Public Class clsSqlite

    ''' <summary>
    ''' Storage format of datetime values: sortable text.
    ''' </summary>
    Public Const DATE_FMT As String = "yyyy-MM-dd HH:mm:ss.fff"

    Public Class clsCol
        Public Name As String
        ''' <summary>SQL Server type with length, e.g. varchar(50); empty for expressions until derived.</summary>
        Public Type As String
        Public Nullable As Boolean = True
        Public IsKey As Boolean
        Public Table As String = ""
        Public BaseName As String = ""
    End Class

    ''' <summary>
    ''' Outcome of one statement: Cols is Nothing when it returns no result set, Count is -1 when no row count.
    ''' </summary>
    Public Class clsRes
        Public Cols As List(Of clsCol)
        Public Rows As New List(Of Object())
        Public Count As Integer = -1
        ''' <summary>Run under SET NO_BROWSETABLE ON / SET FMTONLY ON.</summary>
        Public Browse, FmtOnly As Boolean
    End Class

    <SqliteFunction(Name:="ndtype", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class clsFnType
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return ndTypeInfo(CStr(args(0)))(CInt(args(1)))
        End Function
    End Class

    Private Const BF As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    Private _cn As SqliteConnection
    Private Shared ReadOnly _fTypes As FieldInfo = GetType(SqliteDataReader).GetField("_fieldTypeArray", BF)
    Private _sql As Object
    Private _fmtOnly, _browse As Boolean
    Public ndDbName As String

    Shared Sub New()
        SqliteFunction.RegisterFunction(GetType(clsFnType))
    End Sub

    Public Shared Sub ndInitFolder(ByVal folder As String)
        Directory.CreateDirectory(folder)
        For Each db In {"MELA", "MELA_DOC"}
            Using cn As New SqliteConnection("Data Source=" & Path.Combine(folder, db & ".db"))
                cn.Open()
                Using cmd As New SqliteCommand("PRAGMA journal_mode=WAL", cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Next
    End Sub

    Public Sub New(ByVal folder As String, ByVal database As String)
        ' Any database name other than MELA_DOC, compared without case, opens MELA, whereas SQL
        ' Server refuses a login to a database that does not exist.
        ndDbName = If(String.Equals(database, "MELA_DOC", StringComparison.OrdinalIgnoreCase), "MELA_DOC", "MELA")
        Dim other = If(ndDbName = "MELA", "MELA_DOC", "MELA")
        _cn = New SqliteConnection("Data Source=" & Path.Combine(folder, ndDbName & ".db"))
        _cn.Open()
        _sql = GetType(SqliteConnection).GetField("_sql", BF).GetValue(_cn)
        ndRun("PRAGMA busy_timeout=30000")
        Using cmd As New SqliteCommand("ATTACH DATABASE @f AS " & other, _cn)
            cmd.Parameters.AddWithValue("@f", Path.Combine(folder, other & ".db"))
            cmd.ExecuteNonQuery()
        End Using
        ' INFORMATION_SCHEMA of the main database; names compare case-insensitively
        Dim cat = "SELECT '" & ndDbName & "' COLLATE NOCASE AS TABLE_CATALOG, 'dbo' COLLATE NOCASE AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME"
        ndRun("CREATE TEMP VIEW INFORMATION_SCHEMA_TABLES AS " & cat & ", CASE m.type WHEN 'table' THEN 'BASE TABLE' ELSE 'VIEW' END AS TABLE_TYPE" &
              " FROM main.sqlite_master m WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%'")
        ' Only table columns are listed, with no COLLATION_NAME or DOMAIN columns, while SQL
        ' Server's INFORMATION_SCHEMA.COLUMNS also lists view columns and has those fields.
        ndRun("CREATE TEMP VIEW INFORMATION_SCHEMA_COLUMNS AS " & cat & ", p.name COLLATE NOCASE AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION," &
              " p.dflt_value AS COLUMN_DEFAULT, CASE WHEN p.""notnull"" OR p.pk THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, ndtype(p.type, 0) AS DATA_TYPE," &
              " ndtype(p.type, 1) AS CHARACTER_MAXIMUM_LENGTH, ndtype(p.type, 2) AS CHARACTER_OCTET_LENGTH, ndtype(p.type, 3) AS NUMERIC_PRECISION," &
              " ndtype(p.type, 4) AS NUMERIC_PRECISION_RADIX, ndtype(p.type, 5) AS NUMERIC_SCALE, ndtype(p.type, 6) AS DATETIME_PRECISION," &
              " NULL AS CHARACTER_SET_CATALOG, NULL AS CHARACTER_SET_SCHEMA, NULL AS CHARACTER_SET_NAME, NULL AS COLLATION_CATALOG" &
              " FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%'")
    End Sub

    Public Sub ndClose()
        _cn.Close()
    End Sub

    Public Sub ndRun(ByVal sql As String)
        Using cmd As New SqliteCommand(sql, _cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' {DATA_TYPE, CHARACTER_MAXIMUM_LENGTH (-1 = max), CHARACTER_OCTET_LENGTH, NUMERIC_PRECISION,
    ''' NUMERIC_PRECISION_RADIX, NUMERIC_SCALE, DATETIME_PRECISION} of a declared type such as decimal(18,2).
    ''' </summary>
    Public Shared Function ndTypeInfo(ByVal decl As String) As Object()
        Dim m = Regex.Match(If(decl, ""), "^\s*(\w+)\s*(\(\s*(\w+)\s*(,\s*(\d+)\s*)?\))?")
        Dim name = m.Groups(1).Value.ToLower
        Dim a = m.Groups(3).Value
        Dim r() As Object = {name, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value}
        ' Types without a case here, such as date or datetime2, leave every slot DBNull, whereas
        ' SQL Server gives date and datetime2 a DATETIME_PRECISION.
        Select Case name
            Case "char", "varchar", "binary", "varbinary", "nchar", "nvarchar"
                r(1) = If(a.ToLower = "max", -1, If(a = "", 1, CInt(a)))
                r(2) = If(r(1) > 0 AndAlso name.StartsWith("n"), r(1) * 2, r(1))
            Case "text", "image", "ntext"
                r(1) = If(name = "ntext", 1073741823, 2147483647)
                r(2) = 2147483647
            Case "tinyint", "smallint", "int", "bigint", "decimal", "numeric", "money", "smallmoney"
                Dim k = Array.IndexOf({"tinyint", "smallint", "int", "bigint", "decimal", "numeric", "money", "smallmoney"}, name)
                r(3) = If(a <> "", CInt(a), New Integer() {3, 5, 10, 19, 18, 18, 19, 10}(k))
                r(4) = 10
                r(5) = If(name.EndsWith("money"), 4, If(m.Groups(5).Value <> "", CInt(m.Groups(5).Value), 0))
            Case "float", "real"
                r(3) = If(name = "real", 24, 53)
                r(4) = 2
            Case "datetime", "smalldatetime"
                r(6) = If(name = "datetime", 3, 0)
        End Select
        Return r
    End Function

    ''' <summary>
    ''' Runs a batch; each statement adds its outcome to lst. The first failing statement throws.
    ''' </summary>
    Public Sub ndExecute(ByVal sql As String, ByVal pars As Dictionary(Of String, Object), ByVal lst As List(Of clsRes))
        ' SqlClient appends the SET FMTONLY/NO_BROWSETABLE options without a separator
        sql = Regex.Replace(sql, "\bSET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\b", ";$0;", RegexOptions.IgnoreCase)
        For Each s In ndSplit(sql)
            Dim m = Regex.Match(s, "^SET\s+(\w+)\s*(\w*)", RegexOptions.IgnoreCase)
            If m.Success Then
                If m.Groups(1).Value.ToUpper = "FMTONLY" Then _fmtOnly = m.Groups(2).Value.ToUpper = "ON"
                If m.Groups(1).Value.ToUpper = "NO_BROWSETABLE" Then _browse = m.Groups(2).Value.ToUpper = "ON"
                lst.Add(New clsRes)
            ElseIf _fmtOnly AndAlso Not Regex.IsMatch(s, "^(SELECT|WITH)\b", RegexOptions.IgnoreCase) Then
                lst.Add(New clsRes)
            Else
                Dim r = ndRunOne(ndTranslate(s), pars)
                r.Browse = _browse
                r.FmtOnly = _fmtOnly
                lst.Add(r)
            End If
        Next
    End Sub

    Private Function ndRunOne(ByVal s As String, ByVal pars As Dictionary(Of String, Object)) As clsRes
        Dim r As New clsRes
        Using cmd As New SqliteCommand(s, _cn)
            If pars IsNot Nothing Then
                For Each p In pars
                    cmd.Parameters.AddWithValue(p.Key, p.Value)
                Next
            End If
            Using rd = cmd.ExecuteReader()
                If rd.FieldCount > 0 Then
                    r.Cols = ndCols(rd)
                    While rd.Read()
                        ' Mono fixes a column's type on its first row: read each row with its own types
                        _fTypes.SetValue(rd, Nothing)
                        Dim v(rd.FieldCount - 1) As Object
                        rd.GetValues(v)
                        r.Rows.Add(v)
                    End While
                    r.Count = r.Rows.Count
                    ndDeriveTypes(r)
                ElseIf Regex.IsMatch(s, "^(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase) Then
                    r.Count = rd.RecordsAffected
                End If
            End Using
        End Using
        ' SQL Server refuses a view on missing objects: check it and drop it again
        Dim m = Regex.Match(s, "^CREATE\s+VIEW\s+(.+?)\s*(\(|\bAS\b)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            Try
                ndRunOne("SELECT * FROM " & m.Groups(1).Value & " LIMIT 0", Nothing)
            Catch
                ndRun("DROP VIEW " & m.Groups(1).Value)
                Throw
            End Try
        End If
        Return r
    End Function

    ''' <summary>
    ''' Column name, declared type and, for table columns, origin table, key and nullability.
    ''' </summary>
    Private Function ndCols(ByVal rd As SqliteDataReader) As List(Of clsCol)
        Dim lst As New List(Of clsCol)
        Dim st = GetType(SqliteDataReader).GetField("_activeStatement", BF).GetValue(rd)
        Dim t = _sql.GetType
        For i As Integer = 0 To rd.FieldCount - 1
            Dim c As New clsCol With {.Name = rd.GetName(i), .Type = rd.GetDataTypeName(i)}
            c.Table = If(CStr(t.GetMethod("ColumnTableName", BF).Invoke(_sql, {st, i})), "")
            If c.Table <> "" Then
                c.BaseName = CStr(t.GetMethod("ColumnOriginalName", BF).Invoke(_sql, {st, i}))
                Dim a() As Object = {t.GetMethod("ColumnDatabaseName", BF).Invoke(_sql, {st, i}), c.Table, c.BaseName, Nothing, Nothing, False, False, False}
                Try
                    t.GetMethod("ColumnMetaData", BF).Invoke(_sql, a)
                    c.IsKey = CBool(a(6))
                    c.Nullable = Not (CBool(a(5)) Or c.IsKey)
                Catch
                    ' not a table column (sqlite_master, pragma functions)
                    c.Table = ""
                End Try
            End If
            lst.Add(c)
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Expression columns get a type from their values: integers int/bigint, reals float,
    ''' text in DATE_FMT datetime, other text nvarchar, blobs varbinary(max), only NULLs int.
    ''' </summary>
    Private Sub ndDeriveTypes(ByVal r As clsRes)
        For i As Integer = 0 To r.Cols.Count - 1
            If r.Cols(i).Type <> "" Then Continue For
            Dim big = False, dbl = False, str = False, dat = False, bin = False
            Dim maxLen = 0
            For Each row In r.Rows
                Dim v = row(i)
                If TypeOf v Is Long Then
                    big = big Or CLng(v) > Integer.MaxValue Or CLng(v) < Integer.MinValue
                ElseIf TypeOf v Is Double Then
                    dbl = True
                ElseIf TypeOf v Is String Then
                    Dim d As Date
                    If Not Date.TryParseExact(CStr(v), DATE_FMT, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then str = True Else dat = True
                    maxLen = Math.Max(maxLen, CStr(v).Length)
                ElseIf TypeOf v Is Byte() Then
                    bin = True
                End If
            Next
            ' The type depends on the values returned, not on the expression as in SQL Server:
            ' SELECT 'abc' gives nvarchar(4000) here but varchar(3) there, and an expression
            ' column with no rows becomes int.
            r.Cols(i).Type = If(bin, "varbinary(max)", If(str, If(maxLen > 4000, "nvarchar(max)", "nvarchar(4000)"),
                             If(dat, "datetime", If(dbl, "float", If(big, "bigint", "int")))))
        Next
    End Sub

    ''' <summary>
    ''' Splits at ; outside quotes, brackets and -- comments.
    ''' </summary>
    Private Shared Function ndSplit(ByVal sql As String) As List(Of String)
        Dim lst As New List(Of String)
        Dim q As Char = Nothing
        Dim start As Integer = 0
        For i As Integer = 0 To sql.Length
            Dim ch As Char = If(i < sql.Length, sql(i), ";"c)
            If q <> Nothing Then
                If ch = q Then q = Nothing
            ElseIf ch = "'"c OrElse ch = """"c Then
                q = ch
            ElseIf ch = "["c Then
                q = "]"c
            ElseIf ch = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                q = ControlChars.Lf
            ElseIf ch = ";"c Then
                Dim s = sql.Substring(start, i - start).Trim
                If s <> "" Then lst.Add(s)
                start = i + 1
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' SQL Server text to SQLite: schema parts, INFORMATION_SCHEMA, truncate, N'' literals, SMO create table scripts.
    ''' </summary>
    Private Function ndTranslate(ByVal s As String) As String
        s = ndRepl(s, "(\[\w+\]|\b\w+)\s*\.\s*(\[dbo\]|dbo)\s*\.",
                   Function(m) If(m.Groups(2).Value.Trim("["c, "]"c).Equals(ndDbName, StringComparison.OrdinalIgnoreCase), "", m.Groups(2).Value & "."))
        s = ndRepl(s, "(\[dbo\]|\bdbo)\s*\.", Function(m) "")
        ' Only INFORMATION_SCHEMA.TABLES and COLUMNS are mapped; other INFORMATION_SCHEMA views,
        ' which SQL Server provides, reach SQLite unchanged.
        s = ndRepl(s, "\[?\bINFORMATION_SCHEMA\]?\s*\.\s*\[?(TABLES|COLUMNS)\b\]?", Function(m) "INFORMATION_SCHEMA_" & m.Groups(2).Value)
        s = ndRepl(s, "\bN(?=')", Function(m) "")
        s = ndRepl(s, "^TRUNCATE\s+TABLE\b", Function(m) "DELETE FROM")
        ' GetSchema("DataTypes") asks for user-defined types: there are none
        If Regex.IsMatch(s, "\bsys\.assemblies\b", RegexOptions.IgnoreCase) Then s = "SELECT NULL AS name LIMIT 0"
        If Regex.IsMatch(s, "^CREATE\s+TABLE\b", RegexOptions.IgnoreCase) Then
            ' [col] [type](n) -> [col] "type(n)", kept as declared type
            s = ndRepl(s, "(\]\s+)\[(\w+)\](\s*\([^)]*\))?", Function(m) m.Groups(2).Value & """" & m.Groups(3).Value & Regex.Replace(m.Groups(4).Value, "\s", "") & """")
            s = ndRepl(s, "(?<!"")\b(\w+)\s*\(\s*max\s*\)", Function(m) """" & m.Groups(2).Value & "(max)""")
            s = ndRepl(s, "\)\s*WITH\s*\([^)]*\)", Function(m) ")")
            s = ndRepl(s, "\b(NON)?CLUSTERED\b|\b(TEXTIMAGE_)?ON\s+\[PRIMARY\]|\bCOLLATE\s+\w+", Function(m) "")
        End If
        Return s
    End Function

    ''' <summary>
    ''' Case-insensitive Regex.Replace that leaves '...' literals alone; the pattern's groups start at 2.
    ''' </summary>
    Private Shared Function ndRepl(ByVal s As String, ByVal pat As String, ByVal f As Func(Of Match, String)) As String
        Return Regex.Replace(s, "('[^']*')|" & pat, Function(m) If(m.Groups(1).Success, m.Value, f(m)), RegexOptions.IgnoreCase)
    End Function

End Class
