' SQL Server stand-in: renders T-SQL queries and expressions (ScriptDom) as SQLite SQL, with the SQL Server type of each
' expression. Variables become SQLite parameters; text compares under the case-insensitive collation CI.
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class Session
    ''' <summary>A source of a FROM clause: its alias in the SQLite text and its columns.</summary>
    Friend Class Src
        Public [Alias] As String, Cols As List(Of (N As String, T As ResultColumn)), Table As TInfo
    End Class

    Friend Class Scope
        Public Parent As Scope
        Public Srcs As New List(Of Src)
        Public Ctes As New Dictionary(Of String, Src)(StringComparer.OrdinalIgnoreCase)
        Public Outputs As List(Of (N As String, T As ResultColumn))
        Public InOrderBy As Boolean
        Public Sub New(parent As Scope)
            Me.Parent = parent
        End Sub
    End Class

    ''' <summary>SQLite parameters of the statement being rendered.</summary>
    Friend P As New Dictionary(Of String, Object)
    ''' <summary>Values standing in for fragments (SELECT @v = @v + ... evaluates row by row).</summary>
    Friend Subst As Dictionary(Of TSqlFragment, (V As Object, T As ResultColumn))
    ''' <summary>Set while rendering a view of this database: its own tables go unqualified.</summary>
    Friend ViewDb As String

    Friend Shared Function Q(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
    Friend Shared Function Lit(s As String) As String
        Return If(s Is Nothing, "NULL", "'" & s.Replace("'", "''") & "'")
    End Function
    Friend Function Param(v As Object) As String
        Dim n = "@p" & P.Count
        P(n) = ToStorage(v)
        Return n
    End Function
    Private Shared Function Clone(t As ResultColumn, Optional name As String = Nothing) As ResultColumn
        If t Is Nothing Then Return Nothing
        Return New ResultColumn With {.Name = name, .Type = t.Type, .MaxLength = t.MaxLength, .Precision = t.Precision, .Scale = t.Scale}
    End Function

    Friend Shared Function Unsupported(f As TSqlFragment) As StandInSqlException
        Return Err(40000, "The SQL Server stand-in does not support " & f.GetType().Name & ": " &
            String.Concat(Enumerable.Range(f.FirstTokenIndex, Math.Max(0, f.LastTokenIndex - f.FirstTokenIndex + 1)).Select(Function(i) f.ScriptTokenStream(i).Text)).Trim())
    End Function

    ''' <summary>The type a data type reference names; defaultLen is the length of (n)varchar without one.</summary>
    Friend Function DeclType(dt As DataTypeReference, defaultLen As Integer) As ResultColumn
        Dim name As String
        If TypeOf dt Is SqlDataTypeReference Then
            Dim s = CType(dt, SqlDataTypeReference)
            name = s.SqlDataTypeOption.ToString() & If(s.Parameters.Count > 0, "(" & String.Join(",", s.Parameters.Select(Function(l) l.Value)) & ")", "")
        ElseIf TypeOf dt Is XmlDataTypeReference Then
            name = "xml"
        Else
            name = dt.Name.BaseIdentifier.Value
        End If
        Dim t = ParseType(name, defaultLen)
        If t Is Nothing Then Throw Err(2715, $"Column, parameter, or variable #1: Cannot find data type {name}.")
        Return t
    End Function

    ' ---- scalar expressions ----

    ''' <summary>An expression as SQLite text and its type; COLLATE ..._CS_... compares case-sensitively (BINARY).</summary>
    Friend Function Ex(e As ScalarExpression, sc As Scope) As (S As String, T As ResultColumn)
        Dim x = Ex0(e, sc), c = TryCast(e, PrimaryExpression)?.Collation
        If c Is Nothing Then Return x
        Return (x.S & If(c.Value.Contains("_CS"), " COLLATE BINARY", " COLLATE CI"), x.T)
    End Function

    Private Function Ex0(e As ScalarExpression, sc As Scope) As (S As String, T As ResultColumn)
        Dim sv As (V As Object, T As ResultColumn) = Nothing
        If Subst IsNot Nothing AndAlso Subst.TryGetValue(e, sv) Then Return (Param(sv.V), sv.T)
        Select Case True
            Case TypeOf e Is IntegerLiteral
                Dim v = CType(e, IntegerLiteral).Value, l As Long
                If Not Long.TryParse(v, l) Then Return (v, Typ("decimal(38,0)"))
                ' An integer literal above Integer.MaxValue is typed bigint here. SQL Server types
                ' such a constant as numeric with scale 0.
                Return (v, Typ(If(l > Integer.MaxValue, "bigint", "int")))
            Case TypeOf e Is NumericLiteral
                Dim v = CType(e, NumericLiteral).Value, dot = v.IndexOf("."c)
                Return (v, Typ($"decimal({Math.Max(1, v.Replace(".", "").TrimStart("0"c).Length)},{If(dot < 0, 0, v.Length - dot - 1)})"))
            Case TypeOf e Is RealLiteral : Return (CType(e, RealLiteral).Value, Typ("float"))
            Case TypeOf e Is MoneyLiteral : Return (CType(e, MoneyLiteral).Value.TrimStart("$"c), Typ("money"))
            Case TypeOf e Is StringLiteral
                Dim s = CType(e, StringLiteral)
                Return (Lit(s.Value), Typ(If(s.IsNational, "nvarchar(", "varchar(") & Math.Max(1, s.Value.Length) & ")"))
            Case TypeOf e Is NullLiteral : Return ("NULL", Nothing)
            Case TypeOf e Is BinaryLiteral
                Dim v = CType(e, BinaryLiteral).Value.Substring(2)
                Return ("X'" & If(v.Length Mod 2 = 1, "0", "") & v & "'", Typ("varbinary(max)"))
            Case TypeOf e Is IdentifierLiteral : Return (Lit(CType(e, IdentifierLiteral).Value), Typ("nvarchar(128)"))
            Case TypeOf e Is ColumnReferenceExpression : Return Col(CType(e, ColumnReferenceExpression), sc)
            Case TypeOf e Is VariableReference
                Dim v = GetVar(CType(e, VariableReference).Name)
                If v.Table IsNot Nothing Then Throw Err(137, $"Must declare the scalar variable ""{CType(e, VariableReference).Name}"".")
                Return (Param(v.Value), v.T)
            Case TypeOf e Is GlobalVariableExpression
                Dim g = GlobalVar(CType(e, GlobalVariableExpression).Name)
                Return (Param(g.V), g.T)
            Case TypeOf e Is ParenthesisExpression
                Dim x = Ex(CType(e, ParenthesisExpression).Expression, sc)
                Return ("(" & x.S & ")", x.T)
            Case TypeOf e Is UnaryExpression
                Dim u = CType(e, UnaryExpression), x = Ex(u.Expression, sc)
                Select Case u.UnaryExpressionType
                    Case UnaryExpressionType.Negative : Return ("(-" & x.S & ")", x.T)
                    Case UnaryExpressionType.BitwiseNot : Return ("(~" & x.S & ")", x.T)
                End Select
                Return x
            Case TypeOf e Is BinaryExpression : Return Arith(CType(e, BinaryExpression), sc)
            Case TypeOf e Is FunctionCall : Return Func(CType(e, FunctionCall), sc)
            Case TypeOf e Is LeftFunctionCall : Return Call2("left", CType(e, LeftFunctionCall).Parameters, sc)
            Case TypeOf e Is RightFunctionCall : Return Call2("right", CType(e, RightFunctionCall).Parameters, sc)
            Case TypeOf e Is CastCall
                Dim c = CType(e, CastCall)
                Return CastTo(Ex(c.Parameter, sc), DeclType(c.DataType, 30), "0")
            Case TypeOf e Is ConvertCall
                Dim c = CType(e, ConvertCall)
                Return CastTo(Ex(c.Parameter, sc), DeclType(c.DataType, 30), If(c.Style Is Nothing, "0", Ex(c.Style, sc).S))
            Case TypeOf e Is SearchedCaseExpression
                Dim c = CType(e, SearchedCaseExpression), t As ResultColumn = Nothing, parts As New List(Of String)
                For Each w In c.WhenClauses
                    Dim x = Ex(w.ThenExpression, sc)
                    parts.Add(" WHEN " & Bo(w.WhenExpression, sc) & " THEN " & x.S) : t = Wider(t, x.T)
                Next
                Return CaseEnd("CASE", parts, c.ElseExpression, t, sc)
            Case TypeOf e Is SimpleCaseExpression
                Dim c = CType(e, SimpleCaseExpression), t As ResultColumn = Nothing, parts As New List(Of String), inp = Ex(c.InputExpression, sc)
                For Each w In c.WhenClauses
                    Dim x = Ex(w.ThenExpression, sc)
                    parts.Add(" WHEN " & Ex(w.WhenExpression, sc).S & " THEN " & x.S) : t = Wider(t, x.T)
                Next
                Return CaseEnd("CASE " & inp.S & If(IsNum(inp.T) OrElse IsDate(inp.T), "", " COLLATE CI"), parts, c.ElseExpression, t, sc)
            Case TypeOf e Is CoalesceExpression
                Dim xs = CType(e, CoalesceExpression).Expressions.Select(Function(x) Ex(x, sc)).ToList()
                Return ("coalesce(" & String.Join(", ", xs.Select(Function(x) x.S)) & ")", xs.Aggregate(CType(Nothing, ResultColumn), Function(a, x) Wider(a, x.T)))
            Case TypeOf e Is NullIfExpression
                Dim n = CType(e, NullIfExpression), a = Ex(n.FirstExpression, sc), b = Ex(n.SecondExpression, sc)
                Return ("nullif(" & a.S & If(IsStr(a.T), " COLLATE CI", "") & ", " & b.S & ")", a.T)
            Case TypeOf e Is ScalarSubquery
                Dim qr = Qry(CType(e, ScalarSubquery).QueryExpression, New Scope(sc))
                Return ("(" & qr.S & ")", qr.Cols(0).T)
            Case TypeOf e Is ParameterlessCall
                Select Case CType(e, ParameterlessCall).ParameterlessCallType
                    ' The SESSION_USER, USER and CURRENT_USER kinds fall through to the text
                    ' 'dbo', which is always the same. SQL Server returns the name of the current
                    ' database user.
                    Case ParameterlessCallType.CurrentTimestamp : Return ("t_getdate()", Typ("datetime"))
                    Case ParameterlessCallType.SystemUser : Return ("t_suser_sname()", Typ("nvarchar(128)"))
                End Select
                Return ("'dbo'", Typ("nvarchar(128)"))
        End Select
        Throw Unsupported(e)
    End Function

    Private Function CaseEnd(head As String, parts As List(Of String), els As ScalarExpression, t As ResultColumn, sc As Scope) As (String, ResultColumn)
        Dim e = If(els Is Nothing, "", " ELSE " & Ex(els, sc).S)
        If els IsNot Nothing Then t = Wider(t, Ex(els, sc).T)
        Return (head & String.Concat(parts) & e & " END", t)
    End Function

    Friend Function CastTo(x As (S As String, T As ResultColumn), t As ResultColumn, style As String) As (String, ResultColumn)
        Return ($"t_x_cast({x.S}, {Lit(TypeName(t))}, {style}, {Lit(TypeName(x.T))})", t)
    End Function

    ''' <summary>An expression of type src made fit to be stored in a column of type dst (T-SQL converts on INSERT/UPDATE).</summary>
    Friend Function Fit(s As String, src As ResultColumn, dst As ResultColumn) As String
        If dst Is Nothing Then Return s
        ' kinds: -1 unknown, 0 text, 1 integer, 2 float, 6 decimal/money, else the type itself
        Dim kind = Function(t As ResultColumn) If(t Is Nothing, -1, If(IsStr(t), 0, If(t.Type = SqlType.Decimal OrElse t.Type = SqlType.Money, 6, If(t.Type = SqlType.Float OrElse t.Type = SqlType.Real, 2, If(IsNum(t) AndAlso t.Type <> SqlType.Bit, 1, CInt(t.Type) + 10)))))
        If (kind(src) = kind(dst) OrElse (kind(src) = 1 AndAlso kind(dst) = 2)) AndAlso (dst.Type <> SqlType.Decimal OrElse (src.Type = SqlType.Decimal AndAlso src.Scale <= dst.Scale)) Then Return s
        If s = "NULL" Then Return s
        Return CastTo((s, src), dst, "0").Item1
    End Function

    Private Function Arith(b As BinaryExpression, sc As Scope) As (S As String, T As ResultColumn)
        Dim x = Ex(b.FirstExpression, sc), y = Ex(b.SecondExpression, sc)
        Dim t = Wider(x.T, y.T)
        Select Case b.BinaryExpressionType
            Case BinaryExpressionType.Add
                If IsStr(x.T) AndAlso IsStr(y.T) Then
                    Return ($"({x.S} || {y.S})", New ResultColumn With {.Type = t.Type, .MaxLength = If(x.T.MaxLength < 0 OrElse y.T.MaxLength < 0 OrElse x.T.MaxLength + y.T.MaxLength > 4000, -1, x.T.MaxLength + y.T.MaxLength)})
                End If
                If IsNum(x.T) AndAlso IsNum(y.T) Then Return ($"({x.S} + {y.S})", t)
                If IsDate(x.T) Then Return ($"t_dateadd('day', {y.S}, {x.S})", x.T)
                Return ($"t_x_add({x.S}, {y.S})", If(IsNum(x.T), x.T, If(IsNum(y.T), y.T, If(x.T, y.T))))
            Case BinaryExpressionType.Subtract
                If IsDate(x.T) AndAlso Not IsDate(y.T) Then Return ($"t_dateadd('day', -({y.S}), {x.S})", x.T)
                Return ($"({x.S} - {y.S})", t)
            Case BinaryExpressionType.Multiply : Return ($"({x.S} * {y.S})", t)
            Case BinaryExpressionType.Divide, BinaryExpressionType.Modulo
                Dim op = If(b.BinaryExpressionType = BinaryExpressionType.Divide, "/", "%")
                If (TypeOf b.SecondExpression Is IntegerLiteral OrElse TypeOf b.SecondExpression Is NumericLiteral) AndAlso Val(y.S) <> 0 Then
                    Return ($"({x.S} {op} {y.S})", t)
                End If
                Return ($"t_x_{If(op = "/", "div", "mod")}({x.S}, {y.S})", t)
            Case BinaryExpressionType.BitwiseAnd : Return ($"({x.S} & {y.S})", t)
            Case BinaryExpressionType.BitwiseOr : Return ($"({x.S} | {y.S})", t)
            Case BinaryExpressionType.BitwiseXor : Return ($"(({x.S} | {y.S}) - ({x.S} & {y.S}))", t)
        End Select
        Throw Unsupported(b)
    End Function

    Private Function Call2(name As String, args As IList(Of ScalarExpression), sc As Scope) As (String, ResultColumn)
        Dim xs = args.Select(Function(a) Ex(a, sc)).ToList()
        If xs.Any(Function(x) x.S.EndsWith(" COLLATE BINARY")) AndAlso Funcs.ContainsKey("x_" & name & "cs") Then name = "x_" & name & "cs"
        Dim fn = Funcs(name)
        Return ($"t_{name}({String.Join(", ", xs.Select(Function(x) x.S))})", If(fn.Type = "=0", If(xs.Count > 0, xs(0).T, Nothing), Typ(fn.Type)))
    End Function

    Private Function Func(f As FunctionCall, sc As Scope) As (S As String, T As ResultColumn)
        Dim name = f.FunctionName.Value.ToLowerInvariant(), args = f.Parameters
        ' A function called on a target, such as a method of an xml value, is rejected. SQL Server
        ' accepts these.
        If f.CallTarget IsNot Nothing Then Throw Unsupported(f)
        Dim over = ""
        If f.OverClause IsNot Nothing Then
            Dim o = f.OverClause, parts As New List(Of String)
            If o.Partitions.Count > 0 Then parts.Add("PARTITION BY " & String.Join(", ", o.Partitions.Select(Function(x) Ex(x, sc).S)))
            If o.OrderByClause IsNot Nothing Then parts.Add(OrderBy(o.OrderByClause, sc))
            over = " OVER (" & String.Join(" ", parts) & ")"
        End If
        Dim dist = If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "")
        Select Case name
            Case "count", "count_big"
                Dim star = TypeOf args(0) Is ColumnReferenceExpression AndAlso CType(args(0), ColumnReferenceExpression).ColumnType = ColumnType.Wildcard
                Return ("count(" & If(star, "*", dist & Ex(args(0), sc).S) & ")" & over, Typ(If(name = "count", "int", "bigint")))
            Case "sum", "min", "max", "avg"
                Dim x = Ex(args(0), sc), t = x.T
                If name = "sum" OrElse name = "avg" Then
                    If t IsNot Nothing AndAlso (t.Type = SqlType.TinyInt OrElse t.Type = SqlType.SmallInt OrElse t.Type = SqlType.Bit) Then t = Typ("int")
                    If t IsNot Nothing AndAlso t.Type = SqlType.Decimal Then t = New ResultColumn With {.Type = SqlType.Decimal, .Precision = 38, .Scale = If(name = "avg", Math.Max(t.Scale, CByte(6)), t.Scale)}
                End If
                Dim s = name & "(" & dist & x.S & If(name <> "avg" AndAlso name <> "sum" AndAlso IsStr(t), " COLLATE CI", "") & ")" & over
                If name = "avg" AndAlso t IsNot Nothing AndAlso (t.Type = SqlType.Int OrElse t.Type = SqlType.BigInt) Then s = "CAST(" & s & " AS INTEGER)"
                Return (s, t)
            Case "row_number", "rank", "dense_rank", "ntile" : Return (name & "(" & String.Join(", ", args.Select(Function(a) Ex(a, sc).S)) & ")" & over, Typ("bigint"))
            Case "isnull"
                Dim a = Ex(args(0), sc), b = Ex(args(1), sc)
                Return ($"ifnull({a.S}, {b.S})", If(a.T, b.T))
            Case "dateadd", "datediff", "datepart", "datename"
                Dim part = Lit(If(TypeOf args(0) Is ColumnReferenceExpression, CType(args(0), ColumnReferenceExpression).MultiPartIdentifier.Identifiers(0).Value, CType(args(0), Literal).Value))
                ' DATEADD is always typed datetime here. SQL Server gives DATEADD the type of its
                ' date argument, such as date, datetime2 or smalldatetime.
                Return ($"t_{name}({part}, {String.Join(", ", args.Skip(1).Select(Function(a, i) If(name = "dateadd" AndAlso i = 0, Ex(a, sc).S, DateArg(a, sc))))})", If(name = "dateadd", Typ("datetime"), If(name = "datename", Typ("nvarchar(30)"), Typ("int"))))
            Case "year", "month", "day" : Return ($"t_{name}({DateArg(args(0), sc)})", Typ("int"))
            Case "datalength"
                Dim x = Ex(args(0), sc)
                Return ($"t_datalength({x.S}, {If(x.T IsNot Nothing AndAlso (x.T.Type = SqlType.NVarChar OrElse x.T.Type = SqlType.NChar OrElse x.T.Type = SqlType.NText), 1, 0)})", Typ("int"))
            Case "scope_identity" : Return (Param(Identity), Typ("decimal(38,0)"))
        End Select
        If name.StartsWith("x_") OrElse Not Funcs.ContainsKey(name) Then Throw Err(195, $"'{f.FunctionName.Value}' is not a recognized built-in function name.")
        Return Call2(name, args, sc)
    End Function

    ''' <summary>A date argument: text or a number is read as a datetime, as T-SQL converts it.</summary>
    Private Function DateArg(a As ScalarExpression, sc As Scope) As String
        Dim x = Ex(a, sc)
        Return If(IsDate(x.T) OrElse x.T Is Nothing, x.S, CastTo(x, Typ("datetime"), "0").Item1)
    End Function

    ''' <summary>A column reference resolved against the scopes (inner first), then the select list in ORDER BY.</summary>
    Private Function Col(c As ColumnReferenceExpression, sc As Scope) As (S As String, T As ResultColumn)
        ' Only ordinary column references are rendered; pseudo columns such as $IDENTITY and
        ' $ROWGUID raise the unsupported error. SQL Server accepts them.
        If c.ColumnType <> ColumnType.Regular OrElse c.MultiPartIdentifier Is Nothing Then Throw Unsupported(c)
        Dim ids = c.MultiPartIdentifier.Identifiers, name = ids(ids.Count - 1).Value
        Dim qual = If(ids.Count >= 2, ids(ids.Count - 2).Value, Nothing)
        Dim s = sc
        While s IsNot Nothing
            If qual Is Nothing AndAlso s.InOrderBy AndAlso s.Outputs IsNot Nothing Then
                Dim o = s.Outputs.FindIndex(Function(x) String.Equals(x.N, name, StringComparison.OrdinalIgnoreCase))
                If o >= 0 AndAlso s.Outputs.Where(Function(x) String.Equals(x.N, name, StringComparison.OrdinalIgnoreCase)).Count() = 1 Then Return (Q(name), s.Outputs(o).T)
            End If
            Dim found As (S As String, T As ResultColumn)? = Nothing
            For Each src In s.Srcs
                If qual IsNot Nothing AndAlso Not String.Equals(src.Alias, qual, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim i = src.Cols.FindIndex(Function(x) String.Equals(x.N, name, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then
                    If qual IsNot Nothing Then Throw Err(207, $"Invalid column name '{name}'.")
                    Continue For
                End If
                If found.HasValue Then Throw Err(209, $"Ambiguous column name '{name}'.")
                found = (Q(src.Alias) & "." & Q(src.Cols(i).N), src.Cols(i).T)
                If qual IsNot Nothing Then Exit For
            Next
            If found.HasValue Then Return found.Value
            s = s.Parent
        End While
        If qual IsNot Nothing Then Throw Err(4104, $"The multi-part identifier ""{String.Join(".", ids.Select(Function(i) i.Value))}"" could not be bound.")
        Throw Err(207, $"Invalid column name '{name}'.")
    End Function

    ' ---- conditions ----

    Private Shared ReadOnly CmpOps As New Dictionary(Of BooleanComparisonType, String) From {
        {BooleanComparisonType.Equals, "="}, {BooleanComparisonType.NotEqualToBrackets, "<>"}, {BooleanComparisonType.NotEqualToExclamation, "<>"},
        {BooleanComparisonType.GreaterThan, ">"}, {BooleanComparisonType.LessThan, "<"}, {BooleanComparisonType.GreaterThanOrEqualTo, ">="},
        {BooleanComparisonType.LessThanOrEqualTo, "<="}, {BooleanComparisonType.NotLessThan, ">="}, {BooleanComparisonType.NotGreaterThan, "<="}}

    ''' <summary>Two operands made comparable as T-SQL compares them (text meets a date or number as that type).</summary>
    Private Function Pair(a As (S As String, T As ResultColumn), b As (S As String, T As ResultColumn)) As (A As String, B As String, Coll As String)
        If (IsDate(a.T) OrElse IsNum(a.T)) AndAlso IsStr(b.T) Then b = CastTo(b, a.T, "0")
        If (IsDate(b.T) OrElse IsNum(b.T)) AndAlso IsStr(a.T) Then a = CastTo(a, b.T, "0")
        Dim typed = IsNum(a.T) OrElse IsDate(a.T) OrElse IsNum(b.T) OrElse IsDate(b.T) OrElse a.S.EndsWith(" COLLATE BINARY") OrElse b.S.EndsWith(" COLLATE BINARY")
        Return (a.S, b.S, If(typed, "", " COLLATE CI"))
    End Function

    Friend Function Bo(b As BooleanExpression, sc As Scope) As String
        Select Case True
            Case TypeOf b Is BooleanComparisonExpression
                Dim c = CType(b, BooleanComparisonExpression), p = Pair(Ex(c.FirstExpression, sc), Ex(c.SecondExpression, sc))
                Return $"{p.A} {CmpOps(c.ComparisonType)} {p.B}{p.Coll}"
            Case TypeOf b Is BooleanBinaryExpression
                Dim c = CType(b, BooleanBinaryExpression)
                Return "(" & Bo(c.FirstExpression, sc) & If(c.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Bo(c.SecondExpression, sc) & ")"
            Case TypeOf b Is BooleanNotExpression : Return "NOT (" & Bo(CType(b, BooleanNotExpression).Expression, sc) & ")"
            Case TypeOf b Is BooleanParenthesisExpression : Return "(" & Bo(CType(b, BooleanParenthesisExpression).Expression, sc) & ")"
            Case TypeOf b Is BooleanIsNullExpression
                Dim c = CType(b, BooleanIsNullExpression)
                Return Ex(c.Expression, sc).S & If(c.IsNot, " IS NOT NULL", " IS NULL")
            Case TypeOf b Is InPredicate
                Dim c = CType(b, InPredicate), x = Ex(c.Expression, sc)
                Dim body As String
                If c.Subquery IsNot Nothing Then
                    body = Qry(c.Subquery.QueryExpression, New Scope(sc)).S
                Else
                    body = String.Join(", ", c.Values.Select(Function(v) Pair(x, Ex(v, sc)).B))
                End If
                Return x.S & If(IsStr(x.T) OrElse x.T Is Nothing, " COLLATE CI", "") & If(c.NotDefined, " NOT IN (", " IN (") & body & ")"
            Case TypeOf b Is LikePredicate
                Dim c = CType(b, LikePredicate), v = Ex(c.FirstExpression, sc), p = Ex(c.SecondExpression, sc)
                Dim esc = If(c.EscapeExpression Is Nothing, "", ", " & Ex(c.EscapeExpression, sc).S)
                If v.S.EndsWith(" COLLATE BINARY") OrElse p.S.EndsWith(" COLLATE BINARY") Then Return $"{If(c.NotDefined, "NOT ", "")}t_x_likecs({p.S}, {v.S}{esc})"
                Return v.S & If(c.NotDefined, " NOT LIKE ", " LIKE ") & p.S & If(esc = "", "", " ESCAPE " & esc.Substring(2))
            Case TypeOf b Is BooleanTernaryExpression
                Dim c = CType(b, BooleanTernaryExpression), x = Ex(c.FirstExpression, sc)
                Dim lo = Pair(x, Ex(c.SecondExpression, sc)), hi = Pair(x, Ex(c.ThirdExpression, sc))
                Return "(" & x.S & lo.Coll & If(c.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") & lo.B & " AND " & hi.B & ")"
            Case TypeOf b Is ExistsPredicate : Return "EXISTS (" & Qry(CType(b, ExistsPredicate).Subquery.QueryExpression, New Scope(sc)).S & ")"
        End Select
        Throw Unsupported(b)
    End Function

    ' ---- queries ----

    Friend Function OrderBy(o As OrderByClause, sc As Scope) As String
        sc.InOrderBy = True
        Try
            Return "ORDER BY " & String.Join(", ", o.OrderByElements.Select(
                Function(e)
                    Dim x = Ex(e.Expression, sc)
                    Return x.S & If(IsStr(x.T), " COLLATE CI", "") & If(e.SortOrder = SortOrder.Descending, " DESC", "")
                End Function))
        Finally
            sc.InOrderBy = False
        End Try
    End Function

    ''' <summary>A query as SQLite text and its columns. fit: the types of the columns it is inserted into.</summary>
    Friend Function Qry(q As QueryExpression, sc As Scope, Optional fitTo As IList(Of ResultColumn) = Nothing) As (S As String, Cols As List(Of (N As String, T As ResultColumn)))
        Select Case True
            Case TypeOf q Is QuerySpecification : Return Spec(CType(q, QuerySpecification), sc, fitTo)
            Case TypeOf q Is QueryParenthesisExpression
                Dim r = Qry(CType(q, QueryParenthesisExpression).QueryExpression, sc, fitTo)
                Return ("SELECT * FROM (" & r.S & ")", r.Cols)
            Case TypeOf q Is BinaryQueryExpression
                Dim b = CType(q, BinaryQueryExpression)
                Dim member = Function(m As QueryExpression)
                                 Dim r = Qry(m, sc, fitTo)
                                 Dim spec = TryCast(m, QuerySpecification)
                                 If spec IsNot Nothing AndAlso (spec.OrderByClause IsNot Nothing OrElse spec.TopRowFilter IsNot Nothing) Then r.S = "SELECT * FROM (" & r.S & ")"
                                 Return r
                             End Function
                Dim x = member(b.FirstQueryExpression), y = member(b.SecondQueryExpression)
                Dim op = b.BinaryQueryExpressionType.ToString().ToUpperInvariant() & If(b.All, " ALL", "")
                Dim cols = x.Cols.Select(Function(c, i) (c.N, Wider(c.T, If(i < y.Cols.Count, y.Cols(i).T, Nothing)))).ToList()
                Dim s = x.S & " " & op & " " & y.S
                If b.OrderByClause IsNot Nothing Then
                    Dim o As New Scope(sc) With {.Outputs = cols}
                    s &= " " & OrderBy(b.OrderByClause, o)
                End If
                Return (s, cols)
        End Select
        Throw Unsupported(q)
    End Function

    Private Function Spec(qs As QuerySpecification, outer As Scope, fitTo As IList(Of ResultColumn)) As (S As String, Cols As List(Of (N As String, T As ResultColumn)))
        Dim sc As New Scope(outer)
        Dim from = If(qs.FromClause Is Nothing, "", " FROM " & String.Join(", ", qs.FromClause.TableReferences.Select(Function(t) FromRef(t, sc))))
        Dim exprs As New List(Of String), cols As New List(Of (N As String, T As ResultColumn))
        For Each el In qs.SelectElements
            If TypeOf el Is SelectStarExpression Then
                Dim st = CType(el, SelectStarExpression)
                Dim qual = If(st.Qualifier Is Nothing, Nothing, st.Qualifier.Identifiers.Last().Value)
                Dim srcs = sc.Srcs.Where(Function(s) qual Is Nothing OrElse String.Equals(s.Alias, qual, StringComparison.OrdinalIgnoreCase)).ToList()
                If srcs.Count = 0 Then Throw Err(4104, $"The multi-part identifier ""{qual}"" could not be bound.")
                For Each s In srcs
                    For Each c In s.Cols
                        exprs.Add(Q(s.Alias) & "." & Q(c.N)) : cols.Add(c)
                    Next
                Next
            ElseIf TypeOf el Is SelectScalarExpression Then
                Dim se = CType(el, SelectScalarExpression), x = Ex(se.Expression, sc)
                Dim n = If(se.ColumnName IsNot Nothing, se.ColumnName.Value, If(TypeOf se.Expression Is ColumnReferenceExpression, CType(se.Expression, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value, ""))
                exprs.Add(x.S) : cols.Add((n, x.T))
            Else
                Dim sv = CType(el, SelectSetVariable), x = Ex(sv.Expression, sc)
                exprs.Add(x.S) : cols.Add((sv.Variable.Name, x.T))
            End If
        Next
        Dim xml = TryCast(qs.ForClause, XmlForClause)
        ' The only FOR clause rendered is FOR XML PATH with exactly one option. RAW, AUTO,
        ' EXPLICIT, extra options such as TYPE or ROOT, FOR JSON and FOR BROWSE all raise the
        ' unsupported error. SQL Server accepts all of them.
        If qs.ForClause IsNot Nothing AndAlso (xml Is Nothing OrElse xml.Options.Count <> 1 OrElse xml.Options(0).OptionKind <> XmlForClauseOptions.Path) Then Throw Unsupported(qs.ForClause)
        Dim sb As New Text.StringBuilder("SELECT ")
        If qs.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
        For i = 0 To exprs.Count - 1
            If i > 0 Then sb.Append(", ")
            sb.Append(If(fitTo IsNot Nothing AndAlso i < fitTo.Count, Fit(exprs(i), cols(i).T, fitTo(i)), exprs(i)))
            If xml IsNot Nothing Then
                sb.Append(" AS ""__x" & i & """")
            ElseIf cols(i).N <> "" AndAlso Not cols(i).N.StartsWith("@") Then
                sb.Append(" AS " & Q(cols(i).N))
            End If
        Next
        Dim rest As New Text.StringBuilder(from)
        If qs.WhereClause IsNot Nothing Then rest.Append(" WHERE " & Bo(qs.WhereClause.SearchCondition, sc))
        If qs.GroupByClause IsNot Nothing Then
            rest.Append(" GROUP BY " & String.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(
                Function(g) Ex(CType(g, ExpressionGroupingSpecification).Expression, sc).S)))
        End If
        If qs.HavingClause IsNot Nothing Then rest.Append(" HAVING " & Bo(qs.HavingClause.SearchCondition, sc))
        sc.Outputs = cols
        Dim order = If(qs.OrderByClause Is Nothing, "", " " & OrderBy(qs.OrderByClause, sc))
        If qs.TopRowFilter IsNot Nothing Then
            ' TOP ... PERCENT and TOP ... WITH TIES are refused. SQL Server supports both.
            If qs.TopRowFilter.Percent OrElse qs.TopRowFilter.WithTies Then Throw Unsupported(qs.TopRowFilter)
            order &= " LIMIT " & Ex(qs.TopRowFilter.Expression, sc).S
        End If
        If xml Is Nothing Then Return (sb.ToString() & rest.ToString() & order, cols)
        ' FOR XML PATH('row'): the rows joined into one text in order; a column without a name is plain text
        Dim row = If(xml.Options(0).Value Is Nothing, "row", xml.Options(0).Value.Value)
        Dim body = String.Join(" || ", cols.Select(Function(c, i) If(c.N = "" OrElse c.N = "*", $"ifnull(t_x_xmlesc(""__x{i}""), '')", $"ifnull('<{c.N}>' || t_x_xmlesc(""__x{i}"") || '</{c.N}>', '')")))
        If row <> "" Then body = $"'<{row}>' || {body} || '</{row}>'"
        Dim rn = If(qs.OrderByClause Is Nothing, "0", "ROW_NUMBER() OVER (" & OrderBy(qs.OrderByClause, sc) & ")")
        Return ($"SELECT group_concat({body}, '' ORDER BY ""__rn"") FROM ({sb}, {rn} AS ""__rn""{rest}{order})", New List(Of (N As String, T As ResultColumn)) From {("", Typ("nvarchar(max)"))})
    End Function

    ''' <summary>A FROM item as SQLite text; its sources join the scope.</summary>
    Friend Function FromRef(t As TableReference, sc As Scope) As String
        Select Case True
            Case TypeOf t Is NamedTableReference
                Dim n = CType(t, NamedTableReference), nm = n.SchemaObject
                Dim [alias] = If(n.Alias IsNot Nothing, n.Alias.Value, nm.BaseIdentifier.Value)
                If nm.SchemaIdentifier Is Nothing AndAlso nm.DatabaseIdentifier Is Nothing Then
                    Dim s = sc
                    While s IsNot Nothing
                        Dim cte As Src = Nothing
                        If s.Ctes.TryGetValue(nm.BaseIdentifier.Value, cte) Then
                            sc.Srcs.Add(New Src With {.Alias = [alias], .Cols = cte.Cols})
                            Return Q(cte.Alias) & " AS " & Q([alias])
                        End If
                        s = s.Parent
                    End While
                End If
                Dim ti = Resolve(nm)
                sc.Srcs.Add(New Src With {.Alias = [alias], .Cols = ti.Cols, .Table = If(ti.Type = "S", Nothing, ti)})
                Return ti.Sql & " AS " & Q([alias])
            Case TypeOf t Is VariableTableReference
                Dim v = CType(t, VariableTableReference), ti = TableVar(v.Variable.Name)
                Dim [alias] = If(v.Alias IsNot Nothing, v.Alias.Value, v.Variable.Name)
                sc.Srcs.Add(New Src With {.Alias = [alias], .Cols = ti.Cols, .Table = ti})
                Return ti.Sql & " AS " & Q([alias])
            Case TypeOf t Is QualifiedJoin
                Dim j = CType(t, QualifiedJoin)
                Dim kind = If(j.QualifiedJoinType = QualifiedJoinType.Inner, "JOIN", If(j.QualifiedJoinType = QualifiedJoinType.LeftOuter, "LEFT JOIN", If(j.QualifiedJoinType = QualifiedJoinType.RightOuter, "RIGHT JOIN", "FULL JOIN")))
                Dim a = FromRef(j.FirstTableReference, sc), b = FromRef(j.SecondTableReference, sc)
                Return a & " " & kind & " " & b & " ON " & Bo(j.SearchCondition, sc)
            Case TypeOf t Is UnqualifiedJoin
                Dim j = CType(t, UnqualifiedJoin)
                ' Only CROSS JOIN is rendered among unqualified joins. CROSS APPLY and OUTER
                ' APPLY, which SQL Server supports, raise the unsupported error.
                If j.UnqualifiedJoinType <> UnqualifiedJoinType.CrossJoin Then Throw Unsupported(t)
                Return FromRef(j.FirstTableReference, sc) & " CROSS JOIN " & FromRef(j.SecondTableReference, sc)
            Case TypeOf t Is JoinParenthesisTableReference : Return "(" & FromRef(CType(t, JoinParenthesisTableReference).Join, sc) & ")"
            Case TypeOf t Is QueryDerivedTable
                Dim d = CType(t, QueryDerivedTable), r = Qry(d.QueryExpression, New Scope(sc.Parent))
                Dim cols = r.Cols.Select(Function(c, i) (If(i < d.Columns.Count, d.Columns(i).Value, c.N), c.T)).ToList()
                Dim s = If(d.Columns.Count = 0, r.S, "SELECT " & String.Join(", ", cols.Select(Function(c) "NULL AS " & Q(c.Item1))) & " WHERE 0 UNION ALL SELECT * FROM (" & r.S & ")")
                sc.Srcs.Add(New Src With {.Alias = d.Alias.Value, .Cols = cols})
                Return "(" & s & ") AS " & Q(d.Alias.Value)
            Case TypeOf t Is InlineDerivedTable
                Dim d = CType(t, InlineDerivedTable)
                Dim rows = d.RowValues.Select(Function(r) r.ColumnValues.Select(Function(v) Ex(v, sc)).ToList()).ToList()
                Dim cols = d.Columns.Select(Function(c, i) (c.Value, rows(0)(i).T)).ToList()
                sc.Srcs.Add(New Src With {.Alias = d.Alias.Value, .Cols = cols})
                Return "(SELECT " & String.Join(", ", cols.Select(Function(c, i) $"column{i + 1} AS {Q(c.Item1)}")) & " FROM (VALUES " &
                    String.Join(", ", rows.Select(Function(r) "(" & String.Join(", ", r.Select(Function(x) x.S)) & ")")) & ")) AS " & Q(d.Alias.Value)
        End Select
        Throw Unsupported(t)
    End Function

    ''' <summary>WITH common table expressions: their text, entered into the scope.</summary>
    Friend Function Ctes(w As WithCtesAndXmlNamespaces, sc As Scope) As String
        If w Is Nothing Then Return ""
        Dim parts As New List(Of String)
        For Each c In w.CommonTableExpressions
            Dim name = c.ExpressionName.Value
            Dim anchor = If(TypeOf c.QueryExpression Is BinaryQueryExpression, CType(c.QueryExpression, BinaryQueryExpression).FirstQueryExpression, c.QueryExpression)
            Dim a = Qry(anchor, New Scope(sc))
            Dim cols = a.Cols.Select(Function(x, i) (If(i < c.Columns.Count, c.Columns(i).Value, x.N), x.T)).ToList()
            sc.Ctes(name) = New Src With {.Alias = name, .Cols = cols}
            Dim r = Qry(c.QueryExpression, New Scope(sc))
            parts.Add(Q(name) & "(" & String.Join(", ", cols.Select(Function(x) Q(x.Item1))) & ") AS (" & r.S & ")")
        Next
        Return "WITH RECURSIVE " & String.Join(", ", parts) & " "
    End Function
End Class
