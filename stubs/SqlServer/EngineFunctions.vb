' SQL Server stand-in: SQL Server's types, T-SQL's conversions and the T-SQL built-ins, which run as SQLite functions
' (each entry of Funcs is registered on every session's connection as "t_" & its name).
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Friend Module EngineFunctions
    Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Friend Const DateFmt As String = "yyyy-MM-dd HH:mm:ss.fff"

    ''' <summary>A type: system_type_id, SqlType, max_length in bytes (0: from the declared length), precision, scale.</summary>
    Friend Class TypeDef
        Public Id As Integer, T As SqlType, Len As Integer, Prec As Integer, Scale As Integer
        Public Sub New(id As Integer, t As SqlType, len As Integer, prec As Integer, scale As Integer)
            Me.Id = id : Me.T = t : Me.Len = len : Me.Prec = prec : Me.Scale = scale
        End Sub
    End Class

    Friend ReadOnly Types As New Dictionary(Of String, TypeDef)(StringComparer.OrdinalIgnoreCase) From {
        {"int", New TypeDef(56, SqlType.Int, 4, 10, 0)}, {"bigint", New TypeDef(127, SqlType.BigInt, 8, 19, 0)},
        {"smallint", New TypeDef(52, SqlType.SmallInt, 2, 5, 0)}, {"tinyint", New TypeDef(48, SqlType.TinyInt, 1, 3, 0)},
        {"bit", New TypeDef(104, SqlType.Bit, 1, 1, 0)}, {"decimal", New TypeDef(106, SqlType.Decimal, 17, 38, 38)},
        {"numeric", New TypeDef(108, SqlType.Decimal, 17, 38, 38)}, {"float", New TypeDef(62, SqlType.Float, 8, 53, 0)},
        {"real", New TypeDef(59, SqlType.Real, 4, 24, 0)}, {"money", New TypeDef(60, SqlType.Money, 8, 19, 4)},
        {"smallmoney", New TypeDef(122, SqlType.Money, 4, 10, 4)}, {"datetime", New TypeDef(61, SqlType.DateTime, 8, 23, 3)},
        {"smalldatetime", New TypeDef(58, SqlType.DateTime, 4, 16, 0)}, {"date", New TypeDef(40, SqlType.DateTime, 3, 10, 0)},
        {"datetime2", New TypeDef(42, SqlType.DateTime, 8, 27, 7)}, {"nvarchar", New TypeDef(231, SqlType.NVarChar, 0, 0, 0)},
        {"varchar", New TypeDef(167, SqlType.VarChar, 0, 0, 0)}, {"nchar", New TypeDef(239, SqlType.NChar, 0, 0, 0)},
        {"char", New TypeDef(175, SqlType.Char, 0, 0, 0)}, {"ntext", New TypeDef(99, SqlType.NText, 16, 0, 0)},
        {"text", New TypeDef(35, SqlType.Text, 16, 0, 0)}, {"varbinary", New TypeDef(165, SqlType.VarBinary, 0, 0, 0)},
        {"binary", New TypeDef(173, SqlType.VarBinary, 0, 0, 0)}, {"image", New TypeDef(34, SqlType.VarBinary, 16, 0, 0)},
        {"uniqueidentifier", New TypeDef(36, SqlType.UniqueIdentifier, 16, 0, 0)}, {"xml", New TypeDef(241, SqlType.NText, -1, 0, 0)},
        {"sql_variant", New TypeDef(98, SqlType.NVarChar, 8016, 0, 0)}, {"sysname", New TypeDef(231, SqlType.NVarChar, 256, 0, 0)}}

    ''' <summary>"nvarchar(50)" -> its type; Nothing for no or an unknown type. defaultLen is the length when none is given.</summary>
    Function ParseType(decl As String, Optional defaultLen As Integer = 1) As ResultColumn
        If String.IsNullOrWhiteSpace(decl) Then Return Nothing
        Dim m = Regex.Match(decl, "^\s*\[?(\w+)\]?\s*(?:\(\s*(-?\w+)\s*(?:,\s*(\d+)\s*)?\))?")
        Dim td As TypeDef = Nothing
        If Not m.Success OrElse Not Types.TryGetValue(m.Groups(1).Value, td) Then Return Nothing
        Dim n = m.Groups(1).Value.ToLowerInvariant(), a = m.Groups(2).Value, b = m.Groups(3).Value
        Dim t As New ResultColumn With {.Type = td.T, .Precision = CByte(Math.Min(td.Prec, 38)), .Scale = CByte(If(td.T = SqlType.Decimal, 0, td.Scale))}
        If td.T = SqlType.Decimal Then
            If a <> "" Then t.Precision = CByte(a)
            If b <> "" Then t.Scale = CByte(b)
            If a = "" Then t.Precision = 18
        ElseIf n = "sysname" Then
            t.MaxLength = 128
        ElseIf td.Len = 0 Then
            t.MaxLength = If(a = "", defaultLen, If(a.Equals("max", StringComparison.OrdinalIgnoreCase), -1, Math.Max(-1, CInt(a))))
        End If
        Return t
    End Function

    ''' <summary>The declaration of a type, as stored in SQLite: nvarchar(50), decimal(10,2), int.</summary>
    Function TypeName(t As ResultColumn) As String
        If t Is Nothing Then Return ""
        Dim n = t.Type.ToString().ToLowerInvariant()
        Select Case t.Type
            Case SqlType.NVarChar, SqlType.VarChar, SqlType.NChar, SqlType.Char, SqlType.VarBinary
                Return n & "(" & If(t.MaxLength < 0, "max", t.MaxLength.ToString()) & ")"
            Case SqlType.Decimal : Return "decimal(" & t.Precision & "," & t.Scale & ")"
            Case SqlType.DateTime : Return If(t.Precision = 10, "date", n)
        End Select
        Return n
    End Function

    ''' <summary>The declaration SQLite keeps: nvarchar(max) as nvarchar(-1).</summary>
    Function SqliteDecl(t As ResultColumn) As String
        Return TypeName(t).Replace("(max)", "(-1)")
    End Function

    ''' <summary>sys.columns/sys.types facts of a declared type: sid, len, prec, scale, name, chars, str.</summary>
    Function TypeInfo(decl As String, field As String) As Object
        Dim m = Regex.Match(If(decl, ""), "^\s*(\w+)")
        Dim td As TypeDef = Nothing
        If Not Types.TryGetValue(m.Groups(1).Value, td) Then td = Types("sql_variant")
        Dim t = ParseType(decl)
        If t Is Nothing Then t = New ResultColumn With {.Type = SqlType.NVarChar, .MaxLength = 4000}
        Dim isStr = td.Len = 0 AndAlso td.T <> SqlType.VarBinary, isUni = td.Id = 231 OrElse td.Id = 239 OrElse td.Id = 99
        Select Case field
            Case "sid" : Return CLng(td.Id)
            Case "name" : Return m.Groups(1).Value.ToLowerInvariant()
            Case "len" : Return CLng(If(td.Len <> 0, If(td.T = SqlType.Decimal, If(t.Precision < 10, 5, If(t.Precision < 20, 9, If(t.Precision < 29, 13, 17))), td.Len), If(t.MaxLength < 0, -1, t.MaxLength * If(isUni, 2, 1))))
            Case "chars" : Return If(td.Len = 0 OrElse td.Id = 99 OrElse td.Id = 35, CObj(CLng(t.MaxLength)), Nothing)
            Case "prec" : Return CLng(If(td.T = SqlType.Decimal, t.Precision, If(isStr, 0, td.Prec)))
            Case "scale" : Return CLng(If(td.T = SqlType.Decimal, t.Scale, td.Scale))
            Case "str" : Return CLng(If(isStr OrElse td.Id = 99 OrElse td.Id = 35, 1, 0))
        End Select
        Return Nothing
    End Function

    Function IsStr(t As ResultColumn) As Boolean
        Return t IsNot Nothing AndAlso (t.Type = SqlType.NVarChar OrElse t.Type = SqlType.VarChar OrElse t.Type = SqlType.NChar OrElse
            t.Type = SqlType.Char OrElse t.Type = SqlType.NText OrElse t.Type = SqlType.Text)
    End Function
    Function IsNum(t As ResultColumn) As Boolean
        Return t IsNot Nothing AndAlso t.Type <= SqlType.Money
    End Function
    Function IsDate(t As ResultColumn) As Boolean
        Return t IsNot Nothing AndAlso t.Type = SqlType.DateTime
    End Function
    Function Typ(decl As String) As ResultColumn
        Return ParseType(decl, 30)
    End Function

    ''' <summary>The type of a value read from SQLite or held by .NET, for result columns whose type is not known.</summary>
    Function ValueType(v As Object) As ResultColumn
        If TypeOf v Is Long Then Return Typ(If(CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue, "int", "bigint"))
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return Typ("int")
        If TypeOf v Is Double OrElse TypeOf v Is Single Then Return Typ("float")
        If TypeOf v Is Decimal Then Return Typ("decimal(38,6)")
        If TypeOf v Is DateTime Then Return Typ("datetime")
        If TypeOf v Is Boolean Then Return Typ("bit")
        If TypeOf v Is Byte() Then Return Typ("varbinary(max)")
        If TypeOf v Is Guid Then Return Typ("uniqueidentifier")
        Return Typ("nvarchar(4000)")
    End Function

    ''' <summary>The higher of two types by SQL Server's data type precedence (for CASE, UNION, arithmetic).</summary>
    Function Wider(a As ResultColumn, b As ResultColumn) As ResultColumn
        If a Is Nothing Then Return b
        If b Is Nothing Then Return a
        If IsStr(a) AndAlso IsStr(b) Then
            Dim l = If(a.MaxLength < 0 OrElse b.MaxLength < 0, -1, Math.Max(a.MaxLength, b.MaxLength))
            Return New ResultColumn With {.Type = If(a.Type = SqlType.NVarChar OrElse b.Type = SqlType.NVarChar OrElse a.Type = SqlType.NChar OrElse b.Type = SqlType.NChar, SqlType.NVarChar, SqlType.VarChar), .MaxLength = l}
        End If
        Dim order = {SqlType.DateTime, SqlType.Float, SqlType.Real, SqlType.Decimal, SqlType.Money, SqlType.BigInt, SqlType.Int, SqlType.SmallInt, SqlType.TinyInt, SqlType.Bit}
        Dim rank = Function(t As ResultColumn) If(Array.IndexOf(order, t.Type) < 0, 99, Array.IndexOf(order, t.Type))
        ' Two decimals are combined here by taking the larger precision and the larger scale
        ' separately, so decimal(5,4) with decimal(5,0) gives decimal(5,4). For UNION and CASE,
        ' SQL Server instead keeps room for both sides, max(s1,s2) + max(p1-s1,p2-s2), which gives
        ' decimal(9,4).
        If rank(a) = rank(b) AndAlso a.Type = SqlType.Decimal Then Return New ResultColumn With {.Type = SqlType.Decimal, .Precision = Math.Max(a.Precision, b.Precision), .Scale = Math.Max(a.Scale, b.Scale)}
        Return If(rank(a) <= rank(b), a, b)
    End Function

    ' ---- conversions ----

    Friend Function Err(number As Integer, text As String) As StandInSqlException
        Return New StandInSqlException(number, text)
    End Function

    ''' <summary>A .NET value as SQLite stores it.</summary>
    Function ToStorage(v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFmt, Inv)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        Return v
    End Function

    Private ReadOnly DateStyles As New Dictionary(Of Integer, String) From {
        {101, "MM/dd/yyyy"}, {1, "MM/dd/yy"}, {102, "yyyy.MM.dd"}, {103, "dd/MM/yyyy"}, {3, "dd/MM/yy"}, {104, "dd.MM.yyyy"},
        {105, "dd-MM-yyyy"}, {106, "dd MMM yyyy"}, {107, "MMM dd, yyyy"}, {108, "HH:mm:ss"}, {8, "HH:mm:ss"}, {110, "MM-dd-yyyy"},
        {111, "yyyy/MM/dd"}, {112, "yyyyMMdd"}, {12, "yyMMdd"}, {114, "HH:mm:ss:fff"}, {120, "yyyy-MM-dd HH:mm:ss"}, {20, "yyyy-MM-dd HH:mm:ss"},
        {121, "yyyy-MM-dd HH:mm:ss.fff"}, {21, "yyyy-MM-dd HH:mm:ss.fff"}, {23, "yyyy-MM-dd"}, {126, "yyyy-MM-ddTHH:mm:ss.fff"}, {127, "yyyy-MM-ddTHH:mm:ss.fff"}}
    Private ReadOnly DateIn As String() = {DateFmt, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss",
        "yyyy-MM-ddTHH:mm", "yyyy-MM-dd", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.fff", "MM/dd/yyyy", "MM/dd/yyyy HH:mm:ss", "M/d/yyyy", "M/d/yyyy H:mm:ss",
        "M/d/yyyy h:mm:ss tt", "MMM d yyyy h:mmtt", "MMM d yyyy", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "HH:mm:ss", "HH:mm"}

    Function ParseDate(s As String) As DateTime
        Dim d As DateTime
        s = Regex.Replace(s.Trim(), "\s+", " ")
        If DateTime.TryParseExact(s, DateIn, Inv, DateTimeStyles.AllowWhiteSpaces, d) OrElse DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, d) Then
            Return If(s.Length <= 8 AndAlso s.Contains(":"), New DateTime(1900, 1, 1).Add(d.TimeOfDay), d)
        End If
        Throw Err(241, "Conversion failed when converting date and/or time from character string.")
    End Function

    Function DateToStr(d As DateTime, style As Integer, Optional dateOnly As Boolean = False) As String
        Dim f As String = Nothing
        If dateOnly AndAlso (style = 0 OrElse style = 120 OrElse style = 121 OrElse style = 126 OrElse style = 127) Then Return d.ToString("yyyy-MM-dd", Inv)
        If (style = 126 OrElse style = 127) AndAlso d.Millisecond = 0 Then Return d.ToString("yyyy-MM-ddTHH:mm:ss", Inv)
        If DateStyles.TryGetValue(style, f) Then Return d.ToString(f, Inv)
        ' Any style not in the table falls through to the default mon dd yyyy hh:miAM layout here.
        ' That includes styles SQL Server lays out differently, such as 113, and numbers SQL
        ' Server rejects with an invalid-style error.
        Dim h = d.Hour Mod 12
        If h = 0 Then h = 12
        Dim s = d.ToString("MMM", Inv) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " & h.ToString().PadLeft(2) & ":" & d.ToString("mm", Inv)
        If style = 9 OrElse style = 109 Then s &= d.ToString(":ss:fff", Inv)
        Return s & If(d.Hour < 12, "AM", "PM")
    End Function

    Function NumToStr(v As Object, src As ResultColumn) As String
        If TypeOf v Is Double OrElse TypeOf v Is Single Then
            Dim d = CDbl(v)
            If src IsNot Nothing AndAlso (src.Type = SqlType.Decimal OrElse src.Type = SqlType.Money) Then Return Math.Round(CDec(d), src.Scale, MidpointRounding.AwayFromZero).ToString("F" & src.Scale, Inv)
            If d = Math.Floor(d) AndAlso Math.Abs(d) < 1000000.0 Then Return d.ToString("0", Inv)
            Dim g = d.ToString("G6", Inv)
            Return Regex.Replace(g, "E([+-])(\d+)", Function(m) "e" & m.Groups(1).Value & m.Groups(2).Value.PadLeft(3, "0"c))
        End If
        If TypeOf v Is Decimal AndAlso src IsNot Nothing AndAlso src.Type = SqlType.Decimal Then Return CDec(v).ToString("F" & src.Scale, Inv)
        Return Convert.ToString(v, Inv)
    End Function

    ''' <summary>T-SQL's CAST/CONVERT of a value (storage or .NET) of type src (Nothing: by the value) to type dst; a .NET value.</summary>
    Function CastValue(v As Object, dst As ResultColumn, Optional style As Integer = 0, Optional src As ResultColumn = Nothing) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        If dst Is Nothing Then Return v
        If TypeOf v Is String AndAlso IsDate(src) Then v = ParseDate(CStr(v))
        If TypeOf v Is Long AndAlso src IsNot Nothing AndAlso src.Type = SqlType.Bit Then v = CLng(v) <> 0
        Dim srcName = If(IsStr(src) AndAlso src.Type <> SqlType.NVarChar AndAlso src.Type <> SqlType.NChar, "varchar", "nvarchar")
        Select Case dst.Type
            Case SqlType.Int, SqlType.BigInt, SqlType.SmallInt, SqlType.TinyInt
                Dim n As Decimal
                If TypeOf v Is String Then
                    Dim l As Long
                    If Not Long.TryParse(CStr(v).Trim(), NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite, Inv, l) Then
                        Throw Err(245, $"Conversion failed when converting the {srcName} value '{v}' to data type {TypeName(dst)}.")
                    End If
                    n = l
                ElseIf TypeOf v Is Boolean Then
                    n = If(CBool(v), 1, 0)
                ElseIf TypeOf v Is DateTime Then
                    n = CDec(Math.Round((CDate(v) - New DateTime(1900, 1, 1)).TotalDays))
                ElseIf TypeOf v Is Byte() OrElse TypeOf v Is Guid Then
                    Throw Err(529, "Explicit conversion to data type " & TypeName(dst) & " is not allowed.")
                Else
                    n = Decimal.Truncate(CDec(v))
                End If
                Select Case dst.Type
                    Case SqlType.Int : If n < Integer.MinValue OrElse n > Integer.MaxValue Then Throw Err(8115, "Arithmetic overflow error converting expression to data type int.")
                        Return CInt(n)
                    Case SqlType.SmallInt : If n < Short.MinValue OrElse n > Short.MaxValue Then Throw Err(8115, "Arithmetic overflow error converting expression to data type smallint.")
                        Return CShort(n)
                    Case SqlType.TinyInt : If n < 0 OrElse n > 255 Then Throw Err(8115, "Arithmetic overflow error converting expression to data type tinyint.")
                        Return CByte(n)
                End Select
                Return CLng(n)
            Case SqlType.Bit
                If TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
                    If s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
                    Dim d As Double
                    If Not Double.TryParse(s, NumberStyles.Float, Inv, d) Then Throw Err(245, $"Conversion failed when converting the {srcName} value '{v}' to data type bit.")
                    Return d <> 0
                End If
                If TypeOf v Is Boolean Then Return v
                Return CDbl(v) <> 0
            Case SqlType.Decimal, SqlType.Money, SqlType.Float, SqlType.Real
                Dim d As Decimal, f As Double
                If TypeOf v Is String Then
                    If dst.Type = SqlType.Float OrElse dst.Type = SqlType.Real Then
                        If Not Double.TryParse(CStr(v).Trim(), NumberStyles.Float, Inv, f) Then Throw Err(8114, $"Error converting data type {srcName} to float.")
                        Return If(dst.Type = SqlType.Real, CObj(CSng(f)), f)
                    End If
                    If Not Decimal.TryParse(CStr(v).Trim().TrimStart("$"c), NumberStyles.Float, Inv, d) Then Throw Err(8114, $"Error converting data type {srcName} to numeric.")
                ElseIf TypeOf v Is DateTime Then
                    f = (CDate(v) - New DateTime(1900, 1, 1)).TotalDays : d = CDec(f)
                ElseIf TypeOf v Is Boolean Then
                    d = If(CBool(v), 1, 0) : f = CDbl(d)
                Else
                    If dst.Type = SqlType.Float Then Return CDbl(v)
                    If dst.Type = SqlType.Real Then Return CSng(v)
                    d = CDec(v)
                End If
                If dst.Type = SqlType.Float Then Return CDbl(d)
                If dst.Type = SqlType.Real Then Return CSng(d)
                d = Math.Round(d, If(dst.Type = SqlType.Money, 4, CInt(dst.Scale)), MidpointRounding.AwayFromZero)
                If dst.Type = SqlType.Decimal AndAlso dst.Precision - dst.Scale < 28 AndAlso Math.Abs(d) >= CDec(Math.Pow(10, dst.Precision - dst.Scale)) Then Throw Err(8115, "Arithmetic overflow error converting " & If(TypeOf v Is String, srcName, "numeric") & " to data type numeric.")
                Return d
            Case SqlType.DateTime
                If TypeOf v Is DateTime Then Return v
                If TypeOf v Is String Then
                    Dim s = CStr(v).Trim()
                    If style = 103 OrElse style = 104 OrElse style = 105 Then
                        Dim d As DateTime
                        If DateTime.TryParseExact(s, {"dd/MM/yyyy", "dd.MM.yyyy", "dd-MM-yyyy", "dd/MM/yyyy HH:mm:ss"}, Inv, DateTimeStyles.None, d) Then Return d
                    End If
                    Return ParseDate(s)
                End If
                If TypeOf v Is Byte() OrElse TypeOf v Is Guid Then Throw Err(529, "Explicit conversion to data type datetime is not allowed.")
                Return New DateTime(1900, 1, 1).AddDays(CDbl(v))
            Case SqlType.UniqueIdentifier
                If TypeOf v Is Guid Then Return v
                Dim g As Guid
                If Not Guid.TryParse(CStr(v), g) Then Throw Err(8169, "Conversion failed when converting from a character string to uniqueidentifier.")
                Return g
            Case SqlType.VarBinary
                If TypeOf v Is Byte() Then Return v
                If TypeOf v Is String Then Return If(srcName = "varchar", Encoding.Latin1.GetBytes(CStr(v)), Encoding.Unicode.GetBytes(CStr(v)))
                Dim b = BitConverter.GetBytes(CLng(v))
                Array.Reverse(b)
                ' Only an int source is cut to four bytes. Smallint, tinyint and bit sources keep
                ' all eight bytes, where SQL Server gives two, one and one. A Double is truncated
                ' to a whole number before its bytes are taken, where SQL Server emits the value's
                ' eight IEEE bytes.
                Return If(TypeOf v Is Long AndAlso src IsNot Nothing AndAlso src.Type = SqlType.Int, b.Skip(4).ToArray(), b)
            Case Else
                Dim s As String
                If TypeOf v Is DateTime Then
                    s = DateToStr(CDate(v), style, src IsNot Nothing AndAlso src.Type = SqlType.DateTime AndAlso src.Precision = 10)
                ElseIf TypeOf v Is Boolean Then
                    s = If(CBool(v), "1", "0")
                ElseIf TypeOf v Is Guid Then
                    s = v.ToString().ToUpperInvariant()
                ElseIf TypeOf v Is Byte() Then
                    ' Only style 1 yields hex here. Style 2, which SQL Server renders as hex
                    ' digits without the 0x prefix, is decoded as text, the same as style 0.
                    s = If(style = 1, "0x" & Convert.ToHexString(CType(v, Byte())), If(dst.Type = SqlType.NVarChar OrElse dst.Type = SqlType.NChar, Encoding.Unicode.GetString(CType(v, Byte())), Encoding.Latin1.GetString(CType(v, Byte()))))
                ElseIf TypeOf v Is String Then
                    s = CStr(v)
                Else
                    s = NumToStr(v, src)
                    ' SQL Server returns "*" instead of an error when an int, smallint or tinyint
                    ' goes into a char or varchar that is too short. This stub raises error 8115
                    ' for every number that is not a Double.
                    If dst.MaxLength > 0 AndAlso s.Length > dst.MaxLength AndAlso Not TypeOf v Is Double Then Throw Err(8115, "Arithmetic overflow error converting expression to data type " & TypeName(dst) & ".")
                End If
                If dst.MaxLength > 0 AndAlso s.Length > dst.MaxLength Then s = s.Substring(0, dst.MaxLength)
                If (dst.Type = SqlType.NChar OrElse dst.Type = SqlType.Char) AndAlso dst.MaxLength > 0 Then s = s.PadRight(dst.MaxLength)
                Return s
        End Select
    End Function

    ' ---- LIKE ----

    Private ReadOnly LikeCache As New Concurrent.ConcurrentDictionary(Of String, Regex)

    ''' <summary>A T-SQL LIKE pattern as a .NET regex (case-insensitive); anchored unless unanchored is set (PATINDEX).</summary>
    Function LikeRegex(pattern As String, Optional escape As String = Nothing, Optional unanchored As Boolean = False, Optional caseSensitive As Boolean = False) As Regex
        Return LikeCache.GetOrAdd(pattern & ChrW(0) & escape & ChrW(0) & unanchored.ToString() & caseSensitive.ToString(),
            Function(k)
                Dim sb As New StringBuilder(If(unanchored, "", "^"))
                Dim i = 0
                While i < pattern.Length
                    Dim c = pattern(i)
                    If escape IsNot Nothing AndAlso escape.Length > 0 AndAlso c = escape(0) AndAlso i + 1 < pattern.Length Then
                        i += 1 : sb.Append(Regex.Escape(pattern(i).ToString()))
                    ElseIf c = "%"c Then
                        sb.Append(If(unanchored, ".*?", ".*"))
                    ElseIf c = "_"c Then
                        sb.Append(".")
                    ElseIf c = "["c AndAlso pattern.IndexOf("]"c, i + 1) > i Then
                        Dim j = pattern.IndexOf("]"c, i + 2 - If(pattern.Length > i + 1 AndAlso pattern(i + 1) = "]"c, 0, 1))
                        If j < 0 Then j = pattern.IndexOf("]"c, i + 1)
                        Dim body = pattern.Substring(i + 1, j - i - 1)
                        Dim neg = body.StartsWith("^")
                        If neg Then body = body.Substring(1)
                        sb.Append("[" & If(neg, "^", "") & Regex.Replace(body, "[\\\[\]\^]", "\$0") & "]")
                        i = j
                    Else
                        sb.Append(Regex.Escape(c.ToString()))
                    End If
                    i += 1
                End While
                If Not unanchored Then sb.Append(" *$")
                Return New Regex(sb.ToString(), If(caseSensitive, RegexOptions.None, RegexOptions.IgnoreCase) Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
            End Function)
    End Function

    Function SqlLike(a As Object(), Optional caseSensitive As Boolean = False) As Object
        If a(0) Is Nothing OrElse a(1) Is Nothing Then Return Nothing
        Return If(LikeRegex(Str(a(0)), If(a.Length > 2, Str(a(2)), Nothing), False, caseSensitive).IsMatch(Str(a(1))), 1L, 0L)
    End Function

    ' ---- built-ins ----

    Friend Delegate Function Builtin(s As Session, a As Object()) As Object
    Friend Class Fn
        Public Type As String, F As Builtin
    End Class

    Private Function Str(v As Object) As String
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
        If TypeOf v Is Byte() Then Return Encoding.Unicode.GetString(CType(v, Byte()))
        If TypeOf v Is Double Then Return NumToStr(v, Nothing)
        Return Convert.ToString(v, Inv)
    End Function
    Private Function Num(v As Object) As Double
        If TypeOf v Is String Then Return CDbl(CastValue(v, Typ("float")))
        Return Convert.ToDouble(v, Inv)
    End Function
    Private Function Int(v As Object) As Long
        If TypeOf v Is String Then Return CLng(CastValue(v, Typ("bigint")))
        Return CLng(Math.Truncate(Convert.ToDouble(v, Inv)))
    End Function
    Private Function Dt(v As Object) As DateTime
        If TypeOf v Is String Then Return ParseDate(CStr(v))
        Return New DateTime(1900, 1, 1).AddDays(Num(v))
    End Function
    Private Function AnyNull(a As Object()) As Boolean
        Return a.Any(Function(x) x Is Nothing OrElse TypeOf x Is DBNull)
    End Function

    Private Function DatePart(p As String) As String
        Select Case p.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "year"
            Case "quarter", "qq", "q" : Return "quarter"
            Case "month", "mm", "m" : Return "month"
            Case "dayofyear", "dy", "y" : Return "dayofyear"
            Case "day", "dd", "d" : Return "day"
            Case "week", "wk", "ww" : Return "week"
            Case "weekday", "dw" : Return "weekday"
            Case "hour", "hh" : Return "hour"
            Case "minute", "mi", "n" : Return "minute"
            Case "second", "ss", "s" : Return "second"
            Case "millisecond", "ms" : Return "millisecond"
        End Select
        ' SQL Server also accepts iso_week, microsecond, nanosecond and tzoffset (and their
        ' abbreviations) as dateparts. They are not listed above, so they raise error 155 here.
        Throw Err(155, $"'{p}' is not a recognized datepart option.")
    End Function

    Private Function DateAdd(p As String, n As Long, d As DateTime) As DateTime
        Select Case DatePart(p)
            Case "year" : Return d.AddYears(CInt(n))
            Case "quarter" : Return d.AddMonths(CInt(n * 3))
            Case "month" : Return d.AddMonths(CInt(n))
            Case "week" : Return d.AddDays(n * 7)
            Case "hour" : Return d.AddHours(n)
            Case "minute" : Return d.AddMinutes(n)
            Case "second" : Return d.AddSeconds(n)
            Case "millisecond" : Return d.AddMilliseconds(n)
        End Select
        Return d.AddDays(n)
    End Function

    Private Function DateDiff(p As String, a As DateTime, b As DateTime) As Long
        Select Case DatePart(p)
            Case "year" : Return b.Year - a.Year
            Case "quarter" : Return (b.Year - a.Year) * 4 + (b.Month - 1) \ 3 - (a.Month - 1) \ 3
            Case "month" : Return (b.Year - a.Year) * 12 + b.Month - a.Month
            Case "week" : Return CLng((b.Date.AddDays(-CInt(b.DayOfWeek)) - a.Date.AddDays(-CInt(a.DayOfWeek))).TotalDays) \ 7
            Case "hour" : Return CLng((Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)).TotalHours)
            Case "minute" : Return CLng((Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)).TotalMinutes)
            Case "second" : Return CLng((Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)).TotalSeconds)
            Case "millisecond" : Return CLng((b - a).TotalMilliseconds)
        End Select
        Return CLng((b.Date - a.Date).TotalDays)
    End Function
    Private Function Trunc(d As DateTime, t As Long) As DateTime
        Return New DateTime(d.Ticks - d.Ticks Mod t)
    End Function

    Private Function DatePartOf(p As String, d As DateTime) As Long
        Select Case DatePart(p)
            Case "year" : Return d.Year
            Case "quarter" : Return (d.Month - 1) \ 3 + 1
            Case "month" : Return d.Month
            Case "dayofyear" : Return d.DayOfYear
            Case "day" : Return d.Day
            ' Weeks always start on Sunday here, which matches only SQL Server's default DATEFIRST
            ' 7. SQL Server shifts week and weekday numbers with SET DATEFIRST, and this stub has
            ' no such setting.
            Case "week" : Return (d.DayOfYear + CInt(New DateTime(d.Year, 1, 1).DayOfWeek) - 1) \ 7 + 1
            Case "weekday" : Return CInt(d.DayOfWeek) + 1
            Case "hour" : Return d.Hour
            Case "minute" : Return d.Minute
            Case "second" : Return d.Second
        End Select
        Return d.Millisecond
    End Function

    ''' <summary>T-SQL + of two values of types not known when rendered: numbers add, strings join, a string meets a number as a number.</summary>
    Private Function Add(a As Object()) As Object
        If AnyNull(a) Then Return Nothing
        If TypeOf a(0) Is String AndAlso TypeOf a(1) Is String Then Return CStr(a(0)) & CStr(a(1))
        If TypeOf a(0) Is Byte() AndAlso TypeOf a(1) Is Byte() Then Return CType(a(0), Byte()).Concat(CType(a(1), Byte())).ToArray()
        Dim x = If(TypeOf a(0) Is String, CastValue(a(0), Typ(If(TypeOf a(1) Is Double, "float", "bigint"))), a(0))
        Dim y = If(TypeOf a(1) Is String, CastValue(a(1), Typ(If(TypeOf a(0) Is Double, "float", "bigint"))), a(1))
        If TypeOf x Is Long AndAlso TypeOf y Is Long Then Return CLng(x) + CLng(y)
        Return Convert.ToDouble(x, Inv) + Convert.ToDouble(y, Inv)
    End Function

    Private Function Arith(a As Object(), op As Char) As Object
        If AnyNull(a) Then Return Nothing
        Dim x = If(TypeOf a(0) Is String, CastValue(a(0), Typ("float")), a(0)), y = If(TypeOf a(1) Is String, CastValue(a(1), Typ("float")), a(1))
        If Convert.ToDouble(y, Inv) = 0 Then Throw Err(8134, "Divide by zero error encountered.")
        If TypeOf x Is Long AndAlso TypeOf y Is Long Then Return If(op = "/"c, CLng(x) \ CLng(y), CLng(x) Mod CLng(y))
        Return If(op = "/"c, Convert.ToDouble(x, Inv) / Convert.ToDouble(y, Inv), Convert.ToDouble(x, Inv) Mod Convert.ToDouble(y, Inv))
    End Function

    Private Function QuoteName(s As String, q As String) As String
        If s Is Nothing OrElse s.Length > 128 Then Return Nothing
        Select Case q
            Case """" : Return """" & s.Replace("""", """""") & """"
            Case "'" : Return "'" & s.Replace("'", "''") & "'"
            Case "[", "]", Nothing, "" : Return "[" & s.Replace("]", "]]") & "]"
        End Select
        ' SQL Server also accepts parentheses, angle brackets, braces and a backtick as
        ' QUOTENAME's quote character; each of these gives null here.
        Return Nothing
    End Function

    Private Function Round(a As Object()) As Object
        If AnyNull(a) Then Return Nothing
        Dim n = CInt(Int(a(1)))
        If TypeOf a(0) Is Long AndAlso n >= 0 Then Return a(0)
        Dim d = Num(a(0)), f = Math.Pow(10, n)
        Dim r = If(a.Length > 2 AndAlso Int(a(2)) <> 0, Math.Truncate(d * f) / f, Math.Round(d * f, MidpointRounding.AwayFromZero) / f)
        If TypeOf a(0) Is Long Then Return CLng(r)
        Return r
    End Function

    Private Function IsNumeric(v As Object) As Long
        If v Is Nothing Then Return 0
        If Not TypeOf v Is String Then Return 1
        Dim d As Double, s = CStr(v).Trim()
        Return If(s <> "" AndAlso s <> "." AndAlso Double.TryParse(s.TrimStart("$"c), NumberStyles.Float Or NumberStyles.AllowThousands, Inv, d), 1, 0)
    End Function

    Private Function CharIndex(a As Object(), cmp As StringComparison) As Object
        If a(0) Is Nothing OrElse a(1) Is Nothing Then Return Nothing
        Dim s = Str(a(1)), start = CInt(Math.Max(0, If(a.Length > 2 AndAlso a(2) IsNot Nothing, Int(a(2)) - 1, 0)))
        ' With an empty search string, String.IndexOf returns the start offset, so this gives the
        ' start position (1 when no start is given). SQL Server's CHARINDEX returns 0 for an empty
        ' expression to find.
        Return CLng(s.IndexOf(Str(a(0)), Math.Min(s.Length, start), cmp) + 1)
    End Function

    Private Function PatIndex(a As Object(), cs As Boolean) As Object
        If AnyNull(a) Then Return Nothing
        Dim p = Str(a(0)), body = p.TrimStart("%"c).TrimEnd("%"c)
        Dim m = LikeRegex(If(p.StartsWith("%"), "", "^") & body, Nothing, True, cs).Match(Str(a(1)))
        Return CLng(If(m.Success AndAlso (p.EndsWith("%") OrElse m.Index + m.Length = Str(a(1)).Length), m.Index + 1, 0))
    End Function

    Private Function F(type As String, body As Builtin) As Fn
        Return New Fn With {.Type = type, .F = body}
    End Function
    Private Function S1(body As Func(Of String, Object)) As Builtin
        Return Function(s, a) If(a(0) Is Nothing, Nothing, body(Str(a(0))))
    End Function

    ''' <summary>The T-SQL built-ins run by SQLite as t_name(...): their result type ("=0": the first argument's) and body.
    ''' Arguments arrive as SQLite values (Long, Double, String, Byte(), Nothing).</summary>
    Friend ReadOnly Funcs As New Dictionary(Of String, Fn)(StringComparer.OrdinalIgnoreCase) From {
        {"len", F("int", S1(Function(x) CLng(x.TrimEnd(" "c).Length)))},
        {"datalength", F("int", Function(s, a) If(a(0) Is Nothing, Nothing, CObj(CLng(If(TypeOf a(0) Is Byte(), CType(a(0), Byte()).Length, Str(a(0)).Length * If(Int(a(1)) = 1, 2, 1))))))},
        {"charindex", F("int", Function(s, a) CharIndex(a, StringComparison.OrdinalIgnoreCase))},
        {"x_charindexcs", F("int", Function(s, a) CharIndex(a, StringComparison.Ordinal))},
        {"patindex", F("int", Function(s, a) PatIndex(a, False))},
        {"x_patindexcs", F("int", Function(s, a) PatIndex(a, True))},
        {"left", F("=0", Function(s, a) If(AnyNull(a), Nothing, Str(a(0)).Substring(0, CInt(Math.Min(Math.Max(0, Int(a(1))), Str(a(0)).Length)))))},
        {"right", F("=0", Function(s, a) If(AnyNull(a), Nothing, Str(a(0)).Substring(Str(a(0)).Length - CInt(Math.Min(Math.Max(0, Int(a(1))), Str(a(0)).Length)))))},
        {"substring", F("=0", Function(s, a)
                                  If AnyNull(a) Then Return Nothing
                                  Dim t = Str(a(0)), st = Int(a(1)) - 1, en = st + Int(a(2))
                                  If Int(a(2)) < 0 Then Throw Err(537, "Invalid length parameter passed to the LEFT or SUBSTRING function.")
                                  st = Math.Max(0, Math.Min(st, t.Length)) : en = Math.Max(st, Math.Min(en, t.Length))
                                  Return t.Substring(CInt(st), CInt(en - st))
                              End Function)},
        {"ltrim", F("=0", S1(Function(x) x.TrimStart(" "c)))},
        {"rtrim", F("=0", S1(Function(x) x.TrimEnd(" "c)))},
        {"upper", F("=0", S1(Function(x) x.ToUpperInvariant()))},
        {"lower", F("=0", S1(Function(x) x.ToLowerInvariant()))},
        {"reverse", F("=0", S1(Function(x) New String(x.Reverse().ToArray())))},
        {"replace", F("=0", Function(s, a) If(AnyNull(a), Nothing, If(Str(a(1)) = "", Str(a(0)), Str(a(0)).Replace(Str(a(1)), Str(a(2)), StringComparison.OrdinalIgnoreCase))))},
        {"x_replacecs", F("=0", Function(s, a) If(AnyNull(a), Nothing, If(Str(a(1)) = "", Str(a(0)), Str(a(0)).Replace(Str(a(1)), Str(a(2)), StringComparison.Ordinal))))},
        {"replicate", F("nvarchar(max)", Function(s, a) If(AnyNull(a) OrElse Int(a(1)) < 0, Nothing, String.Concat(Enumerable.Repeat(Str(a(0)), CInt(Int(a(1)))))))},
        {"space", F("varchar(8000)", Function(s, a) If(AnyNull(a) OrElse Int(a(0)) < 0, Nothing, New String(" "c, CInt(Int(a(0))))))},
        {"stuff", F("=0", Function(s, a)
                              If a(0) Is Nothing OrElse a(1) Is Nothing OrElse a(2) Is Nothing Then Return Nothing
                              Dim t = Str(a(0)), st = CInt(Int(a(1))) - 1, l = CInt(Int(a(2)))
                              If st < 0 OrElse st >= t.Length OrElse l < 0 Then Return Nothing
                              Return t.Substring(0, st) & If(Str(a(3)), "") & t.Substring(Math.Min(t.Length, st + l))
                          End Function)},
        {"quotename", F("nvarchar(258)", Function(s, a) QuoteName(Str(a(0)), If(a.Length > 1, Str(a(1)), "[")))},
        {"nchar", F("nchar(1)", Function(s, a) If(a(0) Is Nothing, Nothing, ChrW(CInt(Int(a(0)))).ToString()))},
        {"char", F("char(1)", Function(s, a) If(a(0) Is Nothing, Nothing, Encoding.Latin1.GetString({CByte(Int(a(0)) And 255)})))},
        {"unicode", F("int", S1(Function(x) If(x = "", Nothing, CObj(CLng(AscW(x(0)))))))},
        {"ascii", F("int", S1(Function(x) If(x = "", Nothing, CObj(CLng(Encoding.Latin1.GetBytes(x.Substring(0, 1))(0))))))},
        {"str", F("varchar(10)", Function(s, a) If(a(0) Is Nothing, Nothing, Math.Round(Num(a(0)), If(a.Length > 2, CInt(Int(a(2))), 0), MidpointRounding.AwayFromZero).ToString("F" & If(a.Length > 2, Int(a(2)), 0), Inv).PadLeft(If(a.Length > 1, CInt(Int(a(1))), 10))))},
        {"abs", F("=0", Function(s, a) If(a(0) Is Nothing, Nothing, If(TypeOf a(0) Is Long, CObj(Math.Abs(CLng(a(0)))), Math.Abs(Num(a(0))))))},
        {"sign", F("=0", Function(s, a) If(a(0) Is Nothing, Nothing, CObj(CLng(Math.Sign(Num(a(0)))))))},
        {"round", F("=0", Function(s, a) Round(a))},
        {"floor", F("=0", Function(s, a) If(a(0) Is Nothing, Nothing, If(TypeOf a(0) Is Long, a(0), Math.Floor(Num(a(0))))))},
        {"ceiling", F("=0", Function(s, a) If(a(0) Is Nothing, Nothing, If(TypeOf a(0) Is Long, a(0), Math.Ceiling(Num(a(0))))))},
        {"power", F("=0", Function(s, a) If(AnyNull(a), Nothing, If(TypeOf a(0) Is Long, CObj(CLng(Math.Pow(Num(a(0)), Num(a(1))))), Math.Pow(Num(a(0)), Num(a(1))))))},
        {"sqrt", F("float", Function(s, a) If(a(0) Is Nothing, Nothing, CObj(Math.Sqrt(Num(a(0))))))},
        {"rand", F("float", Function(s, a) Random.Shared.NextDouble())},
        {"getdate", F("datetime", Function(s, a) DateTime.Now.ToString(DateFmt, Inv))},
        {"getutcdate", F("datetime", Function(s, a) DateTime.UtcNow.ToString(DateFmt, Inv))},
        {"sysdatetime", F("datetime", Function(s, a) DateTime.Now.ToString(DateFmt, Inv))},
        {"dateadd", F("datetime", Function(s, a) If(AnyNull(a), Nothing, DateAdd(Str(a(0)), Int(a(1)), Dt(a(2))).ToString(DateFmt, Inv)))},
        {"datediff", F("int", Function(s, a) If(AnyNull(a), Nothing, CObj(DateDiff(Str(a(0)), Dt(a(1)), Dt(a(2))))))},
        {"datepart", F("int", Function(s, a) If(AnyNull(a), Nothing, CObj(DatePartOf(Str(a(0)), Dt(a(1))))))},
        {"datename", F("nvarchar(30)", Function(s, a) If(AnyNull(a), Nothing, If(DatePart(Str(a(0))) = "month", Dt(a(1)).ToString("MMMM", Inv), If(DatePart(Str(a(0))) = "weekday", Dt(a(1)).DayOfWeek.ToString(), DatePartOf(Str(a(0)), Dt(a(1))).ToString()))))},
        {"year", F("int", Function(s, a) If(a(0) Is Nothing, Nothing, CObj(CLng(Dt(a(0)).Year))))},
        {"month", F("int", Function(s, a) If(a(0) Is Nothing, Nothing, CObj(CLng(Dt(a(0)).Month))))},
        {"day", F("int", Function(s, a) If(a(0) Is Nothing, Nothing, CObj(CLng(Dt(a(0)).Day))))},
        {"isnumeric", F("int", Function(s, a) IsNumeric(a(0)))},
        {"isdate", F("int", Function(s, a)
                                If Not TypeOf a(0) Is String Then Return 0L
                                Try
                                    ParseDate(CStr(a(0))) : Return 1L
                                Catch ex As StandInSqlException
                                    Return 0L
                                End Try
                            End Function)},
        {"newid", F("uniqueidentifier", Function(s, a) Guid.NewGuid().ToString().ToUpperInvariant())},
        {"db_name", F("nvarchar(128)", Function(s, a) s.DbName(a))},
        {"db_id", F("smallint", Function(s, a) s.DbId(a))},
        {"object_id", F("int", Function(s, a) s.ObjectId(Str(a(0)), If(a.Length > 1, Str(a(1)), Nothing)))},
        {"object_name", F("nvarchar(128)", Function(s, a) s.ObjectName(a, "name"))},
        {"object_schema_name", F("nvarchar(128)", Function(s, a) s.ObjectName(a, "schema_name"))},
        {"schema_name", F("nvarchar(128)", Function(s, a) s.SchemaName(a))},
        {"schema_id", F("int", Function(s, a) s.SchemaId(a))},
        {"objectproperty", F("int", Function(s, a) s.ObjectProperty(a))},
        {"ident_current", F("decimal(38,0)", Function(s, a) s.IdentCurrent(Str(a(0))))},
        {"scope_identity", F("decimal(38,0)", Function(s, a) s.Identity)},
        {"suser_sname", F("nvarchar(128)", Function(s, a) s.Login)},
        {"suser_name", F("nvarchar(128)", Function(s, a) s.Login)},
        {"original_login", F("nvarchar(128)", Function(s, a) s.Login)},
        {"user_name", F("nvarchar(128)", Function(s, a) "dbo")},
        {"host_name", F("nvarchar(128)", Function(s, a) Environment.MachineName)},
        {"app_name", F("nvarchar(128)", Function(s, a) "")},
        {"serverproperty", F("nvarchar(128)", Function(s, a) s.ServerProperty(Str(a(0))))},
        {"databasepropertyex", F("nvarchar(128)", Function(s, a) s.DatabaseProperty(Str(a(0)), Str(a(1))))},
        {"has_dbaccess", F("int", Function(s, a) If(s.DbId({a(0)}) Is Nothing, Nothing, CObj(1L)))},
        {"has_perms_by_name", F("int", Function(s, a) 1L)},
        {"is_srvrolemember", F("int", Function(s, a) 1L)},
        {"is_member", F("int", Function(s, a) 1L)},
        {"permissions", F("int", Function(s, a) CLng(Integer.MaxValue))},
        {"error_message", F("nvarchar(4000)", Function(s, a) s.ErrorInfo("message"))},
        {"error_number", F("int", Function(s, a) s.ErrorInfo("number"))},
        {"error_severity", F("int", Function(s, a) s.ErrorInfo("severity"))},
        {"error_state", F("int", Function(s, a) s.ErrorInfo("state"))},
        {"error_line", F("int", Function(s, a) s.ErrorInfo("line"))},
        {"error_procedure", F("nvarchar(128)", Function(s, a) Nothing)},
        {"xact_state", F("smallint", Function(s, a) CLng(If(s.TranCount > 0, 1, 0)))},
        {"type_name", F("nvarchar(128)", Function(s, a) If(a(0) Is Nothing, Nothing, Types.FirstOrDefault(Function(t) t.Value.Id = Int(a(0))).Key))},
        {"col_name", F("nvarchar(128)", Function(s, a) s.ColumnInfo(a(0), a(1), Nothing, "name"))},
        {"col_length", F("smallint", Function(s, a) s.ColumnInfo(Nothing, Nothing, a, "len"))},
        {"x_add", F("", Function(s, a) Add(a))},
        {"x_likecs", F("", Function(s, a) SqlLike(a, True))},
        {"x_xmlesc", F("", S1(Function(x) x.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace(vbCr, "&#x0D;")))},
        {"x_div", F("", Function(s, a) Arith(a, "/"c))},
        {"x_mod", F("", Function(s, a) Arith(a, "%"c))},
        {"x_cast", F("", Function(s, a) ToStorage(CastValue(a(0), Typ(Str(a(1))), CInt(Int(If(a(2), 0L))), ParseType(Str(a(3))))))},
        {"x_rowcount", F("bigint", Function(s, a) s.RowCountOf(Str(a(0)), Str(a(1))))},
        {"x_ti", F("", Function(s, a) TypeInfo(Str(a(0)), Str(a(1))))},
        {"x_item", F("", Function(s, a) If(a(0) Is Nothing, Nothing, Str(a(0)).Split("|"c).ElementAtOrDefault(CInt(Int(a(1))))))}}
End Module
