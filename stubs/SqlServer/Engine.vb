' SQL Server stand-in: the T-SQL engine. It parses T-SQL with ScriptDom, runs the control of flow itself and hands
' each query, DML and DDL statement, rendered for SQLite, to SQLite (one file a database in the data folder).
Imports System.IO
Imports System.Threading
Imports Microsoft.Data.Sqlite
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Class Engine
    Friend ReadOnly Folder As String
    Friend ReadOnly Logins As Dictionary(Of String, String)
    Private ReadOnly Dbs As New Dictionary(Of String, DbInfo)(StringComparer.OrdinalIgnoreCase)
    Private Gen As Integer, Spids As Integer = 50

    Friend Class DbInfo
        Public Name As String, Path As String, Created As String, Id As Integer, Gen As Integer
    End Class

    Public Sub New(dataFolder As String, logins As Dictionary(Of String, String))
        Folder = Path.GetFullPath(dataFolder)
        Me.Logins = New Dictionary(Of String, String)(logins, StringComparer.OrdinalIgnoreCase)
        Directory.CreateDirectory(Folder)
        For Each f In Directory.GetFiles(Folder, "tempdb.sqlite*") : File.Delete(f) : Next
        For Each f In Directory.GetFiles(Folder, "*.sqlite")
            Using c = OpenFile(f)
                Dim r = Query(c, "SELECT database_id, create_date FROM __db")
                Dim n = Path.GetFileNameWithoutExtension(f)
                Gen += 1
                Dbs(n) = New DbInfo With {.Name = n, .Path = f, .Id = CInt(r(0)(0)), .Created = CStr(r(0)(1)), .Gen = Gen}
            End Using
        Next
        For Each s In {"master", "tempdb", "model", "msdb"}
            If Not Dbs.ContainsKey(s) Then MakeDb(s, Array.IndexOf({"master", "tempdb", "model", "msdb"}, s) + 1)
        Next
    End Sub

    ''' <summary>Case-insensitive, trailing blanks ignored: SQL Server's default collation.</summary>
    Friend Shared Function CompareCI(a As String, b As String) As Integer
        Return String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), Globalization.CultureInfo.InvariantCulture, Globalization.CompareOptions.IgnoreCase Or Globalization.CompareOptions.IgnoreWidth Or Globalization.CompareOptions.IgnoreKanaType)
    End Function

    Friend Shared Function OpenFile(path As String) As SqliteConnection
        Dim c As New SqliteConnection("Data Source=" & path & ";Pooling=False")
        c.Open()
        c.CreateCollation("CI", AddressOf CompareCI)
        Query(c, "PRAGMA busy_timeout = 30000")
        Return c
    End Function

    Friend Shared Function Query(c As SqliteConnection, sql As String, ParamArray args As Object()) As List(Of Object())
        Using cmd = c.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To args.Length - 1 : cmd.Parameters.AddWithValue("@a" & i, ToStorage(args(i))) : Next
            Dim rows As New List(Of Object())
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim row(r.FieldCount - 1) As Object
                    For i = 0 To r.FieldCount - 1 : row(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i)) : Next
                    rows.Add(row)
                End While
            End Using
            Return rows
        End Using
    End Function

    Private Function MakeDb(name As String, id As Integer) As DbInfo
        Dim p = Path.Combine(Folder, name & ".sqlite")
        Dim created = DateTime.Now.ToString(DateFmt)
        Using c = OpenFile(p)
            Query(c, "PRAGMA journal_mode = WAL")
            Query(c, Session.MetaSql.Replace("{p}", ""))
            Query(c, "INSERT INTO __db VALUES (@a0, @a1)", id, created)
        End Using
        Gen += 1
        Dim d = New DbInfo With {.Name = name, .Path = p, .Id = id, .Created = created, .Gen = Gen}
        Dbs(name) = d
        Return d
    End Function

    Friend Function Find(name As String) As DbInfo
        If name Is Nothing Then Return Nothing
        SyncLock Dbs
            Dim d As DbInfo = Nothing
            Return If(Dbs.TryGetValue(name, d), d, Nothing)
        End SyncLock
    End Function

    Friend Function List() As List(Of DbInfo)
        SyncLock Dbs
            Return Dbs.Values.OrderBy(Function(d) d.Id).ToList()
        End SyncLock
    End Function

    Friend Sub CreateDatabase(name As String)
        SyncLock Dbs
            If Dbs.ContainsKey(name) Then Throw Err(1801, $"Database '{name}' already exists. Choose a different database name.")
            MakeDb(name, Math.Max(4, Dbs.Values.Max(Function(d) d.Id)) + 1)
        End SyncLock
    End Sub

    Friend Sub DropDatabase(name As String)
        SyncLock Dbs
            Dim d = Find(name)
            If d Is Nothing Then Throw Err(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.")
            If d.Id <= 4 Then Throw Err(3708, $"Cannot drop the database '{d.Name}' because it is a system database.")
            Dbs.Remove(d.Name)
            For Each f In {d.Path, d.Path & "-wal", d.Path & "-shm"}
                If File.Exists(f) Then File.Delete(f)
            Next
        End SyncLock
    End Sub

    Public Function CheckLogin(login As String, password As String) As Boolean
        Dim p As String = Nothing
        Return login IsNot Nothing AndAlso Logins.TryGetValue(login, p) AndAlso p = password
    End Function

    Public Function OpenSession(login As String, database As String) As Session
        If String.IsNullOrEmpty(database) Then database = "master"
        Dim d = Find(database)
        If d Is Nothing Then Throw New StandInSqlException(4060, $"Cannot open database ""{database}"" requested by the login. The login failed.")
        Return New Session(Me, login, d.Name, Interlocked.Increment(Spids))
    End Function
End Class

Public Class Session
    Friend ReadOnly Eng As Engine
    Friend ReadOnly Conn As SqliteConnection
    Friend ReadOnly Login As String
    Private ReadOnly Spid As Integer
    Private mDatabase As String

    ''' <summary>One batch's scope: its variables and current database (EXEC of a string has its own).</summary>
    Friend Class Frame
        Public Db As String, Parent As Frame
        Public Vars As New Dictionary(Of String, Var)(StringComparer.OrdinalIgnoreCase)
        Public Temps As New List(Of TInfo)
    End Class
    Friend Class Var
        Public T As ResultColumn, Value As Object, Table As TInfo
    End Class
    Private Class BatchAbort
        Inherits Exception
    End Class
    Private Enum Flow
        Normal
        Break
        [Continue]
        [Return]
    End Enum

    Friend Cur As Frame
    Private Items As List(Of BatchItem)
    Private NoCount As Boolean, XactAbort As Boolean
    Friend RowCount As Long, LastError As Long, Identity As Object, TranCount As Integer
    Private ReadOnly Errors As New Stack(Of (E As StandInSqlException, Line As Integer))
    Private TryDepth As Integer, CurLine As Integer, Seq As Integer
    Private Cancel As CancellationToken
    Private PendingErr As Exception
    Private ReadOnly Attached As New List(Of String), Pinned As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Friend ReadOnly AttGen As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly Aborting As New HashSet(Of Integer) From {102, 137, 156, 195, 207, 208, 209, 241, 245, 4104, 8114, 8115, 1087, 40000}

    Friend Sub New(engine As Engine, login As String, database As String, spid As Integer)
        Eng = engine : Me.Login = login : mDatabase = database : Me.Spid = spid
        Conn = New SqliteConnection("Data Source=:memory:;Pooling=False")
        Conn.Open()
        Conn.CreateCollation("CI", AddressOf Engine.CompareCI)
        For Each kv In Funcs
            Dim fn = kv.Value
            Conn.CreateFunction("t_" & kv.Key, Function(a As Object()) CallFn(fn, a), False)
        Next
        Conn.CreateFunction(Of Object, Object, Object)("like", Function(p, v) SqlLike({p, v}), True)
        Conn.CreateFunction(Of Object, Object, Object, Object)("like", Function(p, v, e) SqlLike({p, v, e}), True)
        Engine.Query(Conn, "PRAGMA busy_timeout = 30000")
        Engine.Query(Conn, MetaSql.Replace("{p}", "temp."))
        Cur = New Frame With {.Db = database}
    End Sub

    Public ReadOnly Property Database As String
        Get
            Return mDatabase
        End Get
    End Property

    Private Function CallFn(fn As Fn, a As Object()) As Object
        Try
            Return ToStorage(fn.F(Me, a))
        Catch ex As Exception
            PendingErr = ex
            Throw
        End Try
    End Function

    ' ---- SQLite ----

    ''' <summary>Attaches a database (at most 10 at once: the least recently used goes) and gives its alias.</summary>
    Friend Function Att(db As String) As String
        If db = "temp" Then Return "temp"
        Dim info = Eng.Find(db)
        If info Is Nothing Then Throw Err(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.")
        Dim g As Integer
        If AttGen.TryGetValue(info.Name, g) Then
            If g = info.Gen Then
                Attached.Remove(info.Name) : Attached.Add(info.Name) : Pinned.Add(info.Name)
                Return Q(info.Name)
            End If
            Detach(info.Name)
        End If
        ' Each session keeps at most ten databases attached and detaches the least recently used
        ' one that the current statement has not pinned. If all ten are pinned, the statement
        ' fails with error 40000. SQL Server sets no such limit on how many databases one
        ' statement may name.
        While Attached.Count >= 10
            Dim victim = Attached.FirstOrDefault(Function(a) Not Pinned.Contains(a))
            If victim Is Nothing Then Throw Err(40000, "The SQL Server stand-in reaches at most 10 databases in one statement.")
            Detach(victim)
        End While
        Raw($"ATTACH DATABASE {Lit(info.Path)} AS {Q(info.Name)}")
        Attached.Add(info.Name) : AttGen(info.Name) = info.Gen : Pinned.Add(info.Name)
        Return Q(info.Name)
    End Function

    Private Sub Detach(name As String)
        Raw("DETACH DATABASE " & Q(name))
        Attached.Remove(name) : AttGen.Remove(name)
    End Sub

    Private Function MapErr(ex As SqliteException) As Exception
        If PendingErr IsNot Nothing Then
            Dim e = PendingErr
            PendingErr = Nothing
            Return e
        End If
        If ex.SqliteErrorCode = 9 Then Return New OperationCanceledException()
        Dim m = Text.RegularExpressions.Regex.Match(ex.Message, "'(.*)'\.?$", Text.RegularExpressions.RegexOptions.Singleline)
        Dim msg = If(m.Success, m.Groups(1).Value, ex.Message)
        Dim after = Function(p As String) msg.Substring(msg.IndexOf(p) + p.Length).Trim()
        If msg.StartsWith("no such table:") Then Return Err(208, $"Invalid object name '{after(":").Replace("""", "")}'.")
        If msg.StartsWith("no such column:") Then Return Err(207, $"Invalid column name '{after(":").Split("."c).Last().Trim(""""c)}'.")
        If msg.StartsWith("UNIQUE constraint failed:") Then
            Dim p = after(":").Split(","c)(0).Split("."c)
            ' Every UNIQUE failure from SQLite becomes error 2627, and its text names no
            ' constraint. SQL Server uses 2627 only for PRIMARY KEY or UNIQUE constraints, names
            ' the constraint, and raises 2601 instead for a unique index that is not a constraint.
            Return Err(2627, $"Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key in object '{String.Join(".", p.Take(p.Length - 1))}'.")
        End If
        If msg.StartsWith("NOT NULL constraint failed:") Then
            Dim p = after(":").Split("."c)
            Return Err(515, $"Cannot insert the value NULL into column '{p.Last()}', table '{String.Join(".", p.Take(p.Length - 1))}'; column does not allow nulls. INSERT fails.")
        End If
        If msg.Contains("database is locked") OrElse msg.Contains("database table is locked") Then Return Err(1222, "Lock request time out period exceeded.")
        If msg.Contains("syntax error") Then Return Err(102, "Incorrect syntax (SQLite: " & msg & ").")
        Return Err(50000, msg)
    End Function

    Private Function NewCmd(sql As String, prm As Dictionary(Of String, Object)) As SqliteCommand
        Dim c = Conn.CreateCommand()
        c.CommandText = sql
        c.CommandTimeout = 0
        For Each kv In prm
            If sql.Contains(kv.Key) Then c.Parameters.AddWithValue(kv.Key, kv.Value)
        Next
        Return c
    End Function

    ''' <summary>Runs SQLite text with the statement's parameters; the rows changed.</summary>
    Friend Function Exec(sql As String) As Integer
        Try
            Using c = NewCmd(sql, P)
                Return c.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Throw MapErr(ex)
        End Try
    End Function

    Private Sub Raw(sql As String)
        Try
            Engine.Query(Conn, sql)
        Catch ex As SqliteException
            Throw MapErr(ex)
        End Try
    End Sub

    ''' <summary>Runs a query with the statement's parameters; its rows as SQLite values (Nothing for NULL).</summary>
    Friend Function Query(sql As String) As List(Of Object())
        Try
            Using c = NewCmd(sql, P), r = c.ExecuteReader()
                Dim rows As New List(Of Object())
                While r.Read()
                    Dim row(r.FieldCount - 1) As Object
                    For i = 0 To r.FieldCount - 1 : row(i) = If(r.IsDBNull(i), Nothing, r.GetValue(i)) : Next
                    rows.Add(row)
                End While
                Return rows
            End Using
        Catch ex As SqliteException
            Throw MapErr(ex)
        End Try
    End Function

    ''' <summary>Runs SQLite text with the arguments @a0, @a1, ... (not the statement's parameters).</summary>
    Friend Function Meta(sql As String, ParamArray args As Object()) As List(Of Object())
        Try
            Return Engine.Query(Conn, sql, args)
        Catch ex As SqliteException
            Throw MapErr(ex)
        End Try
    End Function

    ' ---- batches ----

    Public Function Execute(sql As String, parameters As IList(Of SqlParameterValue), cancel As CancellationToken) As List(Of BatchItem)
        SyncLock Me
            Items = New List(Of BatchItem)
            Me.Cancel = cancel
            Using reg = cancel.Register(Sub() SQLitePCL.raw.sqlite3_interrupt(Conn.Handle))
                Dim f As New Frame With {.Db = mDatabase}
                If parameters IsNot Nothing Then
                    For Each prm In parameters
                        Dim t = If(prm.Type = SqlType.Decimal, ValueType(prm.Value), New ResultColumn With {.Type = prm.Type})
                        f.Vars(prm.Name) = New Var With {.T = t, .Value = CastValue(prm.Value, t)}
                    Next
                End If
                Try
                    RunBatch(sql, f)
                Catch ex As StandInSqlException
                    Report(ex, CurLine)
                End Try
                cancel.ThrowIfCancellationRequested()
            End Using
            Return Items
        End SyncLock
    End Function

    Public Sub Close()
        SyncLock Me
            Try
                If TranCount > 0 Then Raw("ROLLBACK")
            Catch ex As Exception
            End Try
            Conn.Dispose()
        End SyncLock
    End Sub

    Private Sub Report(ex As StandInSqlException, line As Integer)
        Items.Add(New MessageItem With {.Number = ex.Number, .Severity = ex.Severity, .Text = ex.Message, .LineNumber = line})
        LastError = ex.Number
    End Sub

    Private Sub Done(n As Long)
        If Not NoCount Then Items.Add(New DoneItem With {.RowCount = n})
    End Sub

    ''' <summary>Parses and runs one batch in its frame; a batch-ending error ends only this frame (outside TRY).</summary>
    Private Sub RunBatch(sql As String, f As Frame)
        Dim errs As IList(Of ParseError) = Nothing
        Dim script = CType(New TSql100Parser(True).Parse(New StringReader(sql), errs), TSqlScript)
        Dim prev = Cur
        Cur = f
        Try
            If errs.Count > 0 Then
                CurLine = errs(0).Line
                Dim m = Text.RegularExpressions.Regex.Match(errs(0).Message, "near (.*)\.$")
                Throw Err(102, If(m.Success, $"Incorrect syntax near '{m.Groups(1).Value.Trim("'"c)}'.", errs(0).Message))
            End If
            If TranCount = 0 Then
                Dim names As New DbNames
                script.Accept(names)
                Try
                    For Each n In names.Names.Where(Function(x) Eng.Find(x) IsNot Nothing).Take(9)
                        Att(n)
                    Next
                Catch ex As StandInSqlException
                End Try
            End If
            For Each b In script.Batches
                If RunList(b.Statements) = Flow.Return Then Exit For
            Next
        Catch ex As BatchAbort
        Catch ex As StandInSqlException When TryDepth = 0 AndAlso f.Parent IsNot Nothing
            Report(ex, CurLine)
        Finally
            For Each t In f.Temps
                Try
                    DropObject(t)
                Catch ex As Exception
                End Try
            Next
            Cur = prev
            If f.Parent Is Nothing Then mDatabase = f.Db
        End Try
    End Sub

    Private Function RunList(sts As IEnumerable(Of TSqlStatement)) As Flow
        For Each st In sts
            Dim r = RunOne(st)
            If r <> Flow.Normal Then Return r
        Next
        Return Flow.Normal
    End Function

    Private Function RunOne(st As TSqlStatement) As Flow
        Cancel.ThrowIfCancellationRequested()
        CurLine = st.StartLine
        Try
            P.Clear() : Pinned.Clear()
            Dim r As Flow
            Try
                r = Run(st)
            Catch ex As Exception When Not (TypeOf ex Is StandInSqlException OrElse TypeOf ex Is OperationCanceledException OrElse TypeOf ex Is BatchAbort)
                Throw Err(50000, "The SQL Server stand-in failed: " & ex.Message)
            End Try
            If Not (TypeOf st Is IfStatement OrElse TypeOf st Is WhileStatement OrElse TypeOf st Is BeginEndBlockStatement OrElse TypeOf st Is TryCatchStatement) Then LastError = 0
            Return r
        Catch ex As StandInSqlException When TryDepth = 0
            Report(ex, st.StartLine)
            If XactAbort AndAlso TranCount > 0 Then
                Raw("ROLLBACK")
                TranCount = 0
                Throw New BatchAbort()
            End If
            If Aborting.Contains(ex.Number) Then Throw New BatchAbort()
            Return Flow.Normal
        End Try
    End Function

    ' ---- variables and values ----

    Friend Function GetVar(name As String) As Var
        Dim v As Var = Nothing
        If Not Cur.Vars.TryGetValue(name, v) Then Throw Err(137, $"Must declare the scalar variable ""{name}"".")
        Return v
    End Function

    Private Sub SetVar(name As String, value As Object, src As ResultColumn)
        Dim v = GetVar(name)
        v.Value = CastValue(value, v.T, 0, src)
    End Sub

    Friend Function GlobalVar(name As String) As (V As Object, T As ResultColumn)
        Select Case name.ToLowerInvariant()
            Case "@@rowcount" : Return (RowCount, Typ("int"))
            Case "@@error" : Return (LastError, Typ("int"))
            Case "@@identity" : Return (Identity, Typ("decimal(38,0)"))
            Case "@@trancount" : Return (TranCount, Typ("int"))
            Case "@@servername" : Return (Environment.MachineName, Typ("nvarchar(128)"))
            Case "@@servicename" : Return ("MSSQLSERVER", Typ("nvarchar(128)"))
            Case "@@version" : Return ("Microsoft SQL Server 2008 R2 (RTM) - 10.50.1600.1 (X64) (SQL Server stand-in over SQLite)", Typ("nvarchar(300)"))
            Case "@@langid" : Return (0, Typ("smallint"))
            Case "@@language" : Return ("us_english", Typ("nvarchar(128)"))
            Case "@@spid" : Return (Spid, Typ("smallint"))
            ' This is always 0 here, even inside sp_executesql. SQL Server returns one more than
            ' the current nesting level inside sp_executesql.
            Case "@@nestlevel" : Return (0, Typ("int"))
            Case "@@datefirst" : Return (7, Typ("tinyint"))
            Case "@@max_precision" : Return (38, Typ("tinyint"))
            Case "@@textsize" : Return (2147483647, Typ("int"))
        End Select
        Throw Err(137, $"Must declare the scalar variable ""{name}"".")
    End Function

    Friend Function ErrorInfo(field As String) As Object
        If Errors.Count = 0 Then Return Nothing
        Dim e = Errors.Peek()
        Select Case field
            Case "message" : Return e.E.Message
            Case "number" : Return CLng(e.E.Number)
            Case "severity" : Return CLng(e.E.Severity)
            ' ERROR_STATE() always gives 1 here, because no error keeps the state it was raised
            ' with. SQL Server returns the real state, such as the one passed to RAISERROR.
            Case "state" : Return 1L
        End Select
        Return CLng(e.Line)
    End Function

    ''' <summary>The value and type of an expression with no FROM.</summary>
    Friend Function Eval(e As ScalarExpression) As (V As Object, T As ResultColumn)
        If Subst Is Nothing Then
            If TypeOf e Is StringLiteral Then Return (CType(e, StringLiteral).Value, Ex(e, Nothing).T)
            If TypeOf e Is NullLiteral Then Return (Nothing, Nothing)
            If TypeOf e Is VariableReference Then
                Dim v = GetVar(CType(e, VariableReference).Name)
                Return (v.Value, v.T)
            End If
        End If
        Dim saved = P
        P = New Dictionary(Of String, Object)
        Try
            Dim x = Ex(e, New Scope(Nothing))
            Return (Query("SELECT " & x.S)(0)(0), x.T)
        Finally
            P = saved
        End Try
    End Function

    Private Function EvalStr(e As ScalarExpression) As String
        Dim x = Eval(e)
        Return CStr(CastValue(x.V, Typ("nvarchar(max)"), 0, x.T))
    End Function

    Private Function Cond(b As BooleanExpression) As Boolean
        Dim saved = P
        P = New Dictionary(Of String, Object)
        Try
            Return CLng(Query("SELECT CASE WHEN " & Bo(b, New Scope(Nothing)) & " THEN 1 ELSE 0 END")(0)(0)) = 1
        Finally
            P = saved
        End Try
    End Function

    Private Shared Function Compound(v As VariableReference, kind As AssignmentKind, e As ScalarExpression) As ScalarExpression
        If kind = AssignmentKind.Equals Then Return e
        Dim op = [Enum].Parse(Of BinaryExpressionType)(kind.ToString().Replace("Equals", "").Replace("Mod", "Modulo"))
        Return New BinaryExpression With {.BinaryExpressionType = op, .FirstExpression = New VariableReference With {.Name = v.Name}, .SecondExpression = e}
    End Function

    ''' <summary>The databases a batch names (attached before it runs: SQLite attaches none inside a transaction).</summary>
    Private Class DbNames
        Inherits TSqlFragmentVisitor
        Public Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Public Overrides Sub Visit(node As SchemaObjectName)
            If node.DatabaseIdentifier IsNot Nothing Then Names.Add(node.DatabaseIdentifier.Value)
        End Sub
        Public Overrides Sub Visit(node As UseStatement)
            Names.Add(node.DatabaseName.Value)
        End Sub
    End Class

    Private Class VarNames
        Inherits TSqlFragmentVisitor
        Public Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Public Overrides Sub Visit(node As VariableReference)
            Names.Add(node.Name)
        End Sub
    End Class
    Private Shared Function VarsIn(f As TSqlFragment) As HashSet(Of String)
        Dim v As New VarNames
        f.Accept(v)
        Return v.Names
    End Function

    ''' <summary>The largest parts of e that use none of the variables names (SELECT @v = @v + x runs x in the query).</summary>
    Private Shared Sub Collect(e As TSqlFragment, names As HashSet(Of String), frags As List(Of ScalarExpression))
        If TypeOf e Is ScalarExpression AndAlso Not VarsIn(e).Overlaps(names) Then frags.Add(CType(e, ScalarExpression)) : Return
        If TypeOf e Is VariableReference Then Return
        For Each pi In e.GetType().GetProperties()
            If pi.GetIndexParameters().Length > 0 OrElse pi.Name = "ScriptTokenStream" Then Continue For
            Dim v = pi.GetValue(e)
            If TypeOf v Is TSqlFragment Then
                Collect(CType(v, TSqlFragment), names, frags)
            ElseIf TypeOf v Is IEnumerable AndAlso Not TypeOf v Is String Then
                For Each x In CType(v, IEnumerable)
                    If TypeOf x Is TSqlFragment Then Collect(CType(x, TSqlFragment), names, frags)
                Next
            End If
        Next
    End Sub

    ' ---- statements ----

    Private Function Run(st As TSqlStatement) As Flow
        Select Case True
            Case TypeOf st Is BeginEndBlockStatement : Return RunList(CType(st, BeginEndBlockStatement).StatementList.Statements)
            Case TypeOf st Is IfStatement
                Dim s = CType(st, IfStatement)
                If Cond(s.Predicate) Then Return RunOne(s.ThenStatement)
                If s.ElseStatement IsNot Nothing Then Return RunOne(s.ElseStatement)
            Case TypeOf st Is WhileStatement
                Dim s = CType(st, WhileStatement)
                While Cond(s.Predicate)
                    Dim r = RunOne(s.Statement)
                    If r = Flow.Break Then Exit While
                    If r = Flow.Return Then Return r
                End While
            Case TypeOf st Is BreakStatement : Return Flow.Break
            Case TypeOf st Is ContinueStatement : Return Flow.Continue
            Case TypeOf st Is ReturnStatement : Return Flow.Return
            Case TypeOf st Is TryCatchStatement : Return RunTry(CType(st, TryCatchStatement))
            Case TypeOf st Is DeclareVariableStatement
                For Each d In CType(st, DeclareVariableStatement).Declarations
                    ' A DECLARE run again (in a loop) keeps the variable and its value, as in SQL Server.
                    If Not Cur.Vars.ContainsKey(d.VariableName.Value) Then Cur.Vars(d.VariableName.Value) = New Var With {.T = DeclType(d.DataType, 1)}
                    If d.Value IsNot Nothing Then
                        Dim x = Eval(d.Value)
                        SetVar(d.VariableName.Value, x.V, x.T)
                    End If
                Next
            Case TypeOf st Is DeclareTableVariableStatement
                Dim d = CType(st, DeclareTableVariableStatement).Body, name = d.VariableName.Value
                Seq += 1
                Dim t As New TInfo With {.Db = "temp", .DbAlias = "temp", .Alias = "temp", .Schema = "dbo", .Name = name & "#" & Seq}
                t.SName = "dbo." & t.Name : t.Sql = "temp." & Q(t.SName)
                CreateTable(t, d.Definition)
                Cur.Vars(name) = New Var With {.Table = Load(t, True, name)}
                Cur.Temps.Add(t)
            Case TypeOf st Is SetVariableStatement
                Dim s = CType(st, SetVariableStatement)
                If s.CursorDefinition IsNot Nothing Then Throw Unsupported(st)
                Dim x = Eval(Compound(s.Variable, s.AssignmentKind, s.Expression))
                SetVar(s.Variable.Name, x.V, x.T)
                RowCount = 1
            Case TypeOf st Is SelectStatement : RunSelect(CType(st, SelectStatement))
            Case TypeOf st Is InsertStatement : RunInsert(CType(st, InsertStatement))
            Case TypeOf st Is UpdateStatement : RunUpdate(CType(st, UpdateStatement))
            Case TypeOf st Is DeleteStatement : RunDelete(CType(st, DeleteStatement))
            Case TypeOf st Is ExecuteStatement : RunExec(CType(st, ExecuteStatement).ExecuteSpecification)
            Case TypeOf st Is PrintStatement
                ' PRINT leaves RowCount unchanged here, as do RAISERROR, USE, SET options and
                ' BEGIN or COMMIT TRANSACTION. SQL Server resets @@ROWCOUNT to 0 after each of
                ' these statements.
                Items.Add(New MessageItem With {.Number = 0, .Severity = 0, .Text = If(EvalStr(CType(st, PrintStatement).Expression), ""), .LineNumber = st.StartLine})
            Case TypeOf st Is RaiseErrorStatement : RaiseError(CType(st, RaiseErrorStatement))
            Case TypeOf st Is UseStatement
                Dim d = Eng.Find(CType(st, UseStatement).DatabaseName.Value)
                If d Is Nothing Then Throw Err(911, $"Database '{CType(st, UseStatement).DatabaseName.Value}' does not exist. Make sure that the name is entered correctly.")
                Att(d.Name)
                If Cur.Parent Is Nothing AndAlso Not String.Equals(d.Name, Cur.Db, StringComparison.OrdinalIgnoreCase) Then
                    Items.Add(New DatabaseChangedItem With {.OldName = Cur.Db, .NewName = d.Name})
                    mDatabase = d.Name
                End If
                Cur.Db = d.Name
            Case TypeOf st Is PredicateSetStatement
                Dim s = CType(st, PredicateSetStatement)
                If s.Options.HasFlag(SetOptions.NoCount) Then NoCount = s.IsOn
                If s.Options.HasFlag(SetOptions.XactAbort) Then XactAbort = s.IsOn
            ' These SET options (ROWCOUNT, TRANSACTION ISOLATION LEVEL, IDENTITY_INSERT and the
            ' other on/off and command options) and ALTER DATABASE are accepted but change nothing
            ' here. In SQL Server, for example, SET ROWCOUNT limits the rows later statements
            ' affect.
            Case TypeOf st Is SetRowCountStatement, TypeOf st Is SetTransactionIsolationLevelStatement, TypeOf st Is SetIdentityInsertStatement,
                 TypeOf st Is SetCommandStatement, TypeOf st Is SetOnOffStatement, TypeOf st Is AlterDatabaseStatement
            Case TypeOf st Is BeginTransactionStatement
                If TranCount = 0 Then Raw("BEGIN")
                TranCount += 1
            Case TypeOf st Is CommitTransactionStatement
                If TranCount = 0 Then Throw Err(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                TranCount -= 1
                If TranCount = 0 Then Raw("COMMIT")
            Case TypeOf st Is RollbackTransactionStatement
                If TranCount = 0 Then Throw Err(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                ' Every ROLLBACK undoes the whole transaction and sets the count to 0 here,
                ' including ROLLBACK TRANSACTION with a savepoint name. SQL Server would undo only
                ' the work since that savepoint and keep the transaction open.
                Raw("ROLLBACK")
                TranCount = 0
            Case TypeOf st Is CreateDatabaseStatement : Eng.CreateDatabase(CType(st, CreateDatabaseStatement).DatabaseName.Value)
            Case TypeOf st Is DropDatabaseStatement
                For Each d In CType(st, DropDatabaseStatement).Databases
                    Dim info = Eng.Find(d.Value)
                    ' A database counts as in use only when it is this session's current database.
                    ' SQL Server refuses with 3702 when any connection is using the database.
                    If info IsNot Nothing AndAlso String.Equals(info.Name, Cur.Db, StringComparison.OrdinalIgnoreCase) Then Throw Err(3702, $"Cannot drop database ""{info.Name}"" because it is currently in use.")
                    If info IsNot Nothing AndAlso AttGen.ContainsKey(info.Name) Then Detach(info.Name)
                    Eng.DropDatabase(d.Value)
                Next
            Case TypeOf st Is CreateTableStatement
                Dim s = CType(st, CreateTableStatement), t = Resolve(s.SchemaObjectName, False)
                CreateTable(t, s.Definition)
                If t.Db = "temp" AndAlso Cur.Parent IsNot Nothing Then Cur.Temps.Add(t)
            Case TypeOf st Is DropTableStatement, TypeOf st Is DropViewStatement
                For Each n In CType(st, DropObjectsStatement).Objects
                    Dim t = Resolve(n, False)
                    If t.Id = 0 OrElse (t.Type = "V") <> (TypeOf st Is DropViewStatement) Then
                        Throw Err(3701, $"Cannot drop the {If(TypeOf st Is DropViewStatement, "view", "table")} '{n.BaseIdentifier.Value}', because it does not exist or you do not have permission.")
                    End If
                    DropObject(t)
                Next
            Case TypeOf st Is CreateViewStatement
                Dim s = CType(st, CreateViewStatement)
                CreateView(s.SchemaObjectName, s.Columns, s.SelectStatement, False)
            Case TypeOf st Is AlterViewStatement
                Dim s = CType(st, AlterViewStatement)
                CreateView(s.SchemaObjectName, s.Columns, s.SelectStatement, True)
            Case TypeOf st Is CreateIndexStatement
                Dim s = CType(st, CreateIndexStatement), t = Resolve(s.OnName)
                AddIndex(t, s.Name.Value, s.Columns.Select(Function(c) c.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList(), False, False, s.Unique)
            Case TypeOf st Is DropIndexStatement
                For Each c In CType(st, DropIndexStatement).DropIndexClauses
                    If TypeOf c Is DropIndexClause Then
                        DropIndex(Resolve(CType(c, DropIndexClause).Object), CType(c, DropIndexClause).Index.Value, False)
                    Else
                        Dim n = CType(c, BackwardsCompatibleDropIndexClause).Index
                        DropIndex(ResolveName(n.DatabaseIdentifier?.Value, n.SchemaIdentifier?.Value, n.BaseIdentifier.Value, True), n.ChildIdentifier.Value, False)
                    End If
                Next
            Case TypeOf st Is AlterTableAddTableElementStatement
                Dim s = CType(st, AlterTableAddTableElementStatement), t = Resolve(s.SchemaObjectName)
                For Each c In s.Definition.ColumnDefinitions
                    If c.IdentityOptions IsNot Nothing Then Throw Unsupported(c)
                    Exec($"ALTER TABLE {t.Alias}.{Q(t.SName)} ADD COLUMN {ColumnSql(c, False)}")
                Next
                For Each k In Keys(s.Definition)
                    AddIndex(t, k.Name, k.Cols, k.Pk, True, True)
                Next
            Case TypeOf st Is AlterTableDropTableElementStatement
                Dim s = CType(st, AlterTableDropTableElementStatement), t = Resolve(s.SchemaObjectName)
                For Each el In s.AlterTableDropTableElements
                    If el.TableElementType = TableElementType.Column Then
                        Exec($"ALTER TABLE {t.Alias}.{Q(t.SName)} DROP COLUMN {Q(el.Name.Value)}")
                    Else
                        DropIndex(t, el.Name.Value, True)
                    End If
                Next
            Case TypeOf st Is TruncateTableStatement
                Dim t = Resolve(CType(st, TruncateTableStatement).TableName)
                Exec($"DELETE FROM {t.Alias}.{Q(t.SName)}")
                Meta($"UPDATE {t.Alias}.__objects SET ident_value = NULL WHERE object_id = @a0", t.Id)
            Case TypeOf st Is CreateSchemaStatement
                Dim n = CType(st, CreateSchemaStatement).Name.Value, a = Att(Cur.Db)
                If SchemaId({n}) IsNot Nothing Then Throw Err(2714, $"There is already an object named '{n}' in the database.")
                Meta($"INSERT INTO {a}.__schemas VALUES ((SELECT max(coalesce(max(schema_id), 4), 4) + 1 FROM {a}.__schemas), @a0)", n)
            Case TypeOf st Is DropSchemaStatement
                Dim n = CType(st, DropSchemaStatement).Schema.BaseIdentifier.Value, a = Att(Cur.Db)
                If Meta($"SELECT 1 FROM {a}.__schemas WHERE name = @a0", n).Count = 0 Then Throw Err(3701, $"Cannot drop the schema '{n}', because it does not exist or you do not have permission.")
                Dim used = Meta($"SELECT name FROM {a}.__objects WHERE schema_name = @a0", n)
                If used.Count > 0 Then Throw Err(3729, $"Cannot drop schema '{n}' because it is being referenced by object '{used(0)(0)}'.")
                Meta($"DELETE FROM {a}.__schemas WHERE name = @a0", n)
            Case TypeOf st Is AlterSchemaStatement
                Dim s = CType(st, AlterSchemaStatement)
                Transfer(s.Name.Value, s.ObjectName)
            Case TypeOf st Is WaitForStatement
                Dim s = CType(st, WaitForStatement), x = CDate(CastValue(EvalStr(s.Parameter), Typ("datetime")))
                Dim wait = If(s.WaitForOption = WaitForOption.Delay, x.TimeOfDay, x.TimeOfDay - DateTime.Now.TimeOfDay)
                ' For WAITFOR TIME with a time already past today, the wait is negative, so the
                ' statement returns at once here. SQL Server waits until that time on the next
                ' day. Either wait ends early when the batch is cancelled.
                If wait > TimeSpan.Zero Then Cancel.WaitHandle.WaitOne(wait)
            Case Else : Throw Unsupported(st)
        End Select
        Return Flow.Normal
    End Function

    Private Function RunTry(tc As TryCatchStatement) As Flow
        Dim caught As StandInSqlException = Nothing, line = 0
        TryDepth += 1
        Try
            Return RunList(tc.TryStatements.Statements)
        Catch ex As StandInSqlException
            caught = ex : line = CurLine
        Finally
            TryDepth -= 1
        End Try
        Errors.Push((caught, line))
        Try
            Return RunList(tc.CatchStatements.Statements)
        Finally
            Errors.Pop()
        End Try
    End Function

    Private Sub RaiseError(s As RaiseErrorStatement)
        Dim first = Eval(s.FirstParameter), sev = CInt(CastValue(Eval(s.SecondParameter).V, Typ("int")))
        Dim args = s.OptionalParameters.Select(Function(p) Eval(p).V).ToList()
        Dim i = 0
        ' A numeric message id gets the fixed text "Error n, severity s, state 1 was raised." and
        ' any number is accepted. SQL Server looks the id up in sys.messages and raises error 2732
        ' when it is not there.
        Dim msg = If(TypeOf first.V Is String, CStr(first.V), $"Error {first.V}, severity {sev}, state 1 was raised.")
        msg = Text.RegularExpressions.Regex.Replace(msg, "%[-+ 0#]*(\d+|\*)?(\.\d+)?[hl]?([sdiuxXo%])",
            Function(m)
                If m.Groups(3).Value = "%" Then Return "%"
                Dim v = If(i < args.Count, args(i), Nothing)
                i += 1
                Dim t = If(v Is Nothing, "(null)", If(m.Groups(3).Value = "x" OrElse m.Groups(3).Value = "X", Convert.ToInt64(v).ToString(m.Groups(3).Value), Convert.ToString(v, Inv)))
                Dim w = If(m.Groups(1).Success AndAlso m.Groups(1).Value <> "*", CInt(m.Groups(1).Value), 0)
                Return If(m.Value.Contains("-"), t.PadRight(w), t.PadLeft(w))
            End Function)
        Dim num = If(TypeOf first.V Is String, 50000, CInt(CastValue(first.V, Typ("int"))))
        ' Severities 19 to 25 are raised here without WITH LOG or sysadmin membership, both of
        ' which SQL Server requires, and severity 20 or more does not end the connection here. The
        ' state argument of RAISERROR is never read, so each message keeps State 1.
        If sev <= 10 Then
            Items.Add(New MessageItem With {.Number = num, .Severity = CByte(sev), .Text = msg, .LineNumber = CurLine})
        Else
            Dim e = Err(num, msg)
            e.Severity = CByte(Math.Min(sev, 25))
            Throw e
        End If
    End Sub

    Private Function Target(t As TableReference, sc As Scope) As (T As TInfo, [Alias] As String)
        If TypeOf t Is VariableTableReference Then
            Dim v = CType(t, VariableTableReference)
            Return (TableVar(v.Variable.Name), v.Variable.Name)
        End If
        Dim n = CType(t, NamedTableReference).SchemaObject
        If sc IsNot Nothing AndAlso n.SchemaIdentifier Is Nothing AndAlso n.DatabaseIdentifier Is Nothing Then
            Dim s = sc.Srcs.FirstOrDefault(Function(x) String.Equals(x.Alias, n.BaseIdentifier.Value, StringComparison.OrdinalIgnoreCase))
            If s IsNot Nothing AndAlso s.Table IsNot Nothing Then Return (s.Table, s.Alias)
        End If
        Dim ti = Resolve(n)
        ' Only user tables (type U) are accepted as targets of INSERT, UPDATE or DELETE. An
        ' updatable view, which SQL Server would modify, is refused here with 4406.
        If ti.Type <> "U" Then Throw Err(4406, $"Update or insert of view or function '{n.BaseIdentifier.Value}' failed because it contains a derived or constant field.")
        If sc IsNot Nothing Then
            Dim s = sc.Srcs.FirstOrDefault(Function(x) x.Table IsNot Nothing AndAlso x.Table.Id = ti.Id AndAlso x.Table.Db = ti.Db)
            If s IsNot Nothing Then Return (ti, s.Alias)
        End If
        Return (ti, ti.Name)
    End Function

    Private Function ColType(t As TInfo, name As String) As ResultColumn
        Dim i = t.Cols.FindIndex(Function(c) String.Equals(c.N, name, StringComparison.OrdinalIgnoreCase))
        If i < 0 Then Throw Err(207, $"Invalid column name '{name}'.")
        Return t.Cols(i).T
    End Function

    Private Sub RunSelect(st As SelectStatement)
        Dim qs = TryCast(st.QueryExpression, QuerySpecification)
        If qs IsNot Nothing AndAlso qs.SelectElements.Any(Function(e) TypeOf e Is SelectSetVariable) Then AssignSelect(qs) : Return
        Dim sc As New Scope(Nothing)
        Dim w = Ctes(st.WithCtesAndXmlNamespaces, sc)
        Dim qr = Qry(st.QueryExpression, sc)
        If st.Into IsNot Nothing Then
            Dim t = Resolve(st.Into, False)
            If t.Id <> 0 Then Throw Err(2714, $"There is already an object named '{t.Name}' in the database.")
            If qr.Cols.Any(Function(c) c.N = "") Then Throw Err(1038, "An object or column name is missing or empty. For SELECT INTO statements, verify each column has a name.")
            Exec($"CREATE TABLE {t.Alias}.{Q(t.SName)} ({String.Join(", ", qr.Cols.Select(Function(c) Q(c.N) & " " & SqliteDecl(If(c.T, Typ("int"))) & If(IsStr(c.T), " COLLATE CI", "")))})")
            Dim id = NewId(t) : t.Id = id
            Meta($"INSERT INTO {t.Alias}.__objects (object_id, name, schema_id, schema_name, type, type_desc, parent_object_id, sqlite_name, create_date, modify_date) VALUES (@a0, @a1, 1, @a2, 'U', 'USER_TABLE', 0, @a3, @a4, @a4)",
                 id, t.Name, t.Schema, t.SName, DateTime.Now.ToString(DateFmt))
            If t.Db = "temp" AndAlso Cur.Parent IsNot Nothing Then Cur.Temps.Add(t)
            Dim n = Exec($"INSERT INTO {t.Alias}.{Q(t.SName)} {w}{qr.S}")
            RowCount = n : Done(n)
            Return
        End If
        Emit(Query(w & qr.S), qr.Cols)
    End Sub

    ''' <summary>A result set: types as rendered, else by the values; values as the types say.</summary>
    Private Sub Emit(rows As List(Of Object()), cols As List(Of (N As String, T As ResultColumn)))
        Dim rs As New ResultSetItem
        For i = 0 To cols.Count - 1
            Dim t = cols(i).T
            If t Is Nothing Then
                Dim k = i, v = rows.Select(Function(r) r(k)).FirstOrDefault(Function(x) x IsNot Nothing)
                t = If(v Is Nothing, Typ("int"), ValueType(v))
            End If
            rs.Columns.Add(Clone(t, cols(i).N))
        Next
        For Each r In rows
            rs.Rows.Add(r.Select(Function(v, i) CastValue(v, rs.Columns(i), 0, rs.Columns(i))).ToArray())
        Next
        Items.Add(rs)
        RowCount = rows.Count
        Done(rows.Count)
    End Sub

    Private Sub AssignSelect(qs As QuerySpecification)
        Dim sets = qs.SelectElements.OfType(Of SelectSetVariable)().ToList()
        If sets.Count <> qs.SelectElements.Count Then Throw Err(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.")
        Dim exprs = sets.Select(Function(s) Compound(s.Variable, s.AssignmentKind, s.Expression)).ToList()
        Dim names As New HashSet(Of String)(sets.Select(Function(s) s.Variable.Name), StringComparer.OrdinalIgnoreCase)
        Dim perRow = exprs.Any(Function(x) VarsIn(x).Overlaps(names))
        Dim frags As New List(Of ScalarExpression)
        If perRow Then
            For Each x In exprs : Collect(x, names, frags) : Next
        Else
            frags.AddRange(exprs)
        End If
        Dim q2 As New QuerySpecification With {.FromClause = qs.FromClause, .WhereClause = qs.WhereClause, .GroupByClause = qs.GroupByClause, .HavingClause = qs.HavingClause,
            .OrderByClause = qs.OrderByClause, .TopRowFilter = qs.TopRowFilter, .UniqueRowFilter = qs.UniqueRowFilter}
        For Each f In frags : q2.SelectElements.Add(New SelectScalarExpression With {.Expression = f}) : Next
        If frags.Count = 0 Then q2.SelectElements.Add(New SelectScalarExpression With {.Expression = New IntegerLiteral With {.Value = "1"}})
        Dim r = Qry(q2, New Scope(Nothing))
        Dim rows = Query(r.S)
        For Each row In rows
            If perRow Then
                Subst = New Dictionary(Of TSqlFragment, (V As Object, T As ResultColumn))
                For i = 0 To frags.Count - 1 : Subst(frags(i)) = (row(i), r.Cols(i).T) : Next
                Try
                    For i = 0 To sets.Count - 1
                        Dim x = Eval(exprs(i))
                        SetVar(sets(i).Variable.Name, x.V, x.T)
                    Next
                Finally
                    Subst = Nothing
                End Try
            Else
                For i = 0 To sets.Count - 1 : SetVar(sets(i).Variable.Name, row(i), r.Cols(i).T) : Next
            End If
        Next
        RowCount = rows.Count : Done(rows.Count)
    End Sub

    Private Sub RunInsert(st As InsertStatement)
        Dim spec = st.InsertSpecification, sc As New Scope(Nothing)
        Dim w = Ctes(st.WithCtesAndXmlNamespaces, sc)
        Dim t = Target(spec.Target, Nothing).T
        Dim cols = If(spec.Columns.Count > 0, spec.Columns.Select(Function(c) c.MultiPartIdentifier.Identifiers.Last().Value).ToList(),
                      t.Cols.Where(Function(c) Not String.Equals(c.N, t.Ident, StringComparison.OrdinalIgnoreCase)).Select(Function(c) c.N).ToList())
        Dim types = cols.Select(Function(c) ColType(t, c)).ToList()
        Dim head = $"INSERT INTO {t.Alias}.{Q(t.SName)} ({String.Join(", ", cols.Select(Function(c) Q(c)))}) "
        Dim n As Integer
        Select Case True
            Case TypeOf spec.InsertSource Is ValuesInsertSource
                Dim vs = CType(spec.InsertSource, ValuesInsertSource)
                If vs.IsDefaultValues Then
                    n = Exec($"INSERT INTO {t.Alias}.{Q(t.SName)} DEFAULT VALUES")
                Else
                    Dim rows = vs.RowValues.Select(
                        Function(r)
                            If r.ColumnValues.Count <> cols.Count Then Throw Err(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                            Return "(" & String.Join(", ", r.ColumnValues.Select(
                                Function(v, i)
                                    ' The DEFAULT keyword inside a VALUES row is refused here,
                                    ' whereas SQL Server inserts the column's default there.
                                    ' DEFAULT VALUES for a whole row is still handled above.
                                    If TypeOf v Is DefaultLiteral Then Throw Unsupported(v)
                                    Dim x = Ex(v, sc)
                                    Return Fit(x.S, x.T, types(i))
                                End Function)) & ")"
                        End Function).ToList()
                    n = Exec(head & "VALUES " & String.Join(", ", rows))
                End If
            Case TypeOf spec.InsertSource Is SelectInsertSource
                Dim qr = Qry(CType(spec.InsertSource, SelectInsertSource).Select, sc, types)
                If qr.Cols.Count <> cols.Count Then Throw Err(121, "The select list for the INSERT statement contains more items than the insert list. The number of SELECT values must match the number of INSERT columns.")
                n = Exec(w & head & qr.S)
            Case Else
                Dim saved = Items, got As List(Of BatchItem)
                Items = New List(Of BatchItem)
                Try
                    RunExec(CType(spec.InsertSource, ExecuteInsertSource).Execute)
                Finally
                    got = Items : Items = saved
                End Try
                Items.AddRange(got.Where(Function(i) TypeOf i Is MessageItem))
                For Each row In got.OfType(Of ResultSetItem)().SelectMany(Function(r) r.Rows)
                    P.Clear()
                    If row.Length <> cols.Count Then Throw Err(213, "Column name or number of supplied values does not match table definition.")
                    n += Exec(head & "VALUES (" & String.Join(", ", row.Select(Function(v, i) Fit(Param(v), If(v Is Nothing, Nothing, ValueType(v)), types(i)))) & ")")
                Next
        End Select
        RowCount = n
        If t.Ident IsNot Nothing AndAlso n > 0 Then
            Identity = CastValue(Meta($"SELECT ident_value FROM {t.Alias}.__objects WHERE object_id = @a0", t.Id)(0)(0), Typ("decimal(38,0)"))
        End If
        Done(n)
    End Sub

    Private Function Where(w As WhereClause, sc As Scope) As String
        Return If(w Is Nothing, "", " WHERE " & Bo(w.SearchCondition, sc))
    End Function

    Private Sub RunUpdate(st As UpdateStatement)
        Dim u = st.UpdateSpecification, sc As New Scope(Nothing)
        Dim w = Ctes(st.WithCtesAndXmlNamespaces, sc)
        Dim from = If(u.FromClause Is Nothing, Nothing, String.Join(", ", u.FromClause.TableReferences.Select(Function(x) FromRef(x, sc))))
        Dim tg = Target(u.Target, sc), t = tg.T
        If Not sc.Srcs.Any(Function(s) s.Alias = tg.Alias) Then
            from = If(from Is Nothing, "", from & ", ") & t.Sql & " AS " & Q(tg.Alias)
            sc.Srcs.Add(New Src With {.Alias = tg.Alias, .Cols = t.Cols, .Table = t})
        End If
        Dim cols As New List(Of String), vals As New List(Of String)
        For Each c In u.SetClauses
            Dim a = TryCast(c, AssignmentSetClause)
            ' A SET clause that assigns a variable, such as SET @v = col or SET @v = col = expr,
            ' is refused here, though SQL Server accepts both. Only plain column assignments pass.
            If a Is Nothing OrElse a.Variable IsNot Nothing Then Throw Unsupported(c)
            Dim name = a.Column.MultiPartIdentifier.Identifiers.Last().Value
            Dim e = a.NewValue
            If a.AssignmentKind <> AssignmentKind.Equals Then
                e = New BinaryExpression With {.BinaryExpressionType = [Enum].Parse(Of BinaryExpressionType)(a.AssignmentKind.ToString().Replace("Equals", "").Replace("Mod", "Modulo")), .FirstExpression = a.Column, .SecondExpression = a.NewValue}
            End If
            Dim x = Ex(e, sc)
            cols.Add(Q(name)) : vals.Add(Fit(x.S, x.T, ColType(t, name)))
        Next
        Dim top = If(u.TopRowFilter Is Nothing, "", " LIMIT " & Ex(u.TopRowFilter.Expression, sc).S)
        Dim n = Exec($"{w}UPDATE {t.Alias}.{Q(t.SName)} AS ""__u"" SET {String.Join(", ", cols.Select(Function(c, i) $"{c} = ""__s"".""v{i}"""))} FROM (SELECT {Q(tg.Alias)}.rowid AS ""__rid""" &
                     String.Concat(vals.Select(Function(v, i) $", {v} AS ""v{i}""")) & $" FROM {from}{Where(u.WhereClause, sc)}{top}) AS ""__s"" WHERE ""__u"".rowid = ""__s"".""__rid""")
        RowCount = n : Done(n)
    End Sub

    Private Sub RunDelete(st As DeleteStatement)
        Dim d = st.DeleteSpecification, sc As New Scope(Nothing)
        Dim w = Ctes(st.WithCtesAndXmlNamespaces, sc)
        Dim from = If(d.FromClause Is Nothing, Nothing, String.Join(", ", d.FromClause.TableReferences.Select(Function(x) FromRef(x, sc))))
        Dim tg = Target(d.Target, sc), t = tg.T
        If Not sc.Srcs.Any(Function(s) s.Alias = tg.Alias) Then
            from = If(from Is Nothing, "", from & ", ") & t.Sql & " AS " & Q(tg.Alias)
            sc.Srcs.Add(New Src With {.Alias = tg.Alias, .Cols = t.Cols, .Table = t})
        End If
        Dim top = If(d.TopRowFilter Is Nothing, "", " LIMIT " & Ex(d.TopRowFilter.Expression, sc).S)
        Dim n = Exec($"{w}DELETE FROM {t.Alias}.{Q(t.SName)} WHERE rowid IN (SELECT {Q(tg.Alias)}.rowid FROM {from}{Where(d.WhereClause, sc)}{top})")
        RowCount = n : Done(n)
    End Sub

    Private Sub RunExec(spec As ExecuteSpecification)
        ' EXEC @rc = ... sets the return code to 0 before the call, and nothing here changes it
        ' afterwards. SQL Server gives sp_executesql a nonzero return code when it fails.
        If spec.Variable IsNot Nothing Then SetVar(spec.Variable.Name, 0, Typ("int"))
        If TypeOf spec.ExecutableEntity Is ExecutableStringList Then
            Dim text = String.Concat(CType(spec.ExecutableEntity, ExecutableStringList).Strings.Select(Function(s) EvalStr(s)))
            RunBatch(text, New Frame With {.Db = Cur.Db, .Parent = Cur})
            Return
        End If
        Dim pr = CType(spec.ExecutableEntity, ExecutableProcedureReference)
        Dim ps = pr.Parameters
        If pr.ProcedureReference.ProcedureReference Is Nothing Then Throw Unsupported(pr)
        Dim name = pr.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value
        Select Case name.ToLowerInvariant()
            Case "sp_executesql"
                Dim f As New Frame With {.Db = Cur.Db, .Parent = Cur}
                Dim stmt = EvalStr(ps(0).ParameterValue)
                Dim decl As New List(Of DeclareVariableElement)
                If ps.Count > 1 Then
                    Dim defs = EvalStr(ps(1).ParameterValue)
                    If Not String.IsNullOrWhiteSpace(defs) Then
                        Dim errs As IList(Of ParseError) = Nothing
                        Dim sc = CType(New TSql100Parser(True).Parse(New StringReader("DECLARE " & Text.RegularExpressions.Regex.Replace(defs, "\b(OUTPUT|OUT)\b", "", Text.RegularExpressions.RegexOptions.IgnoreCase)), errs), TSqlScript)
                        If errs.Count > 0 Then Throw Err(102, $"Incorrect syntax near '{defs}'.")
                        decl.AddRange(CType(sc.Batches(0).Statements(0), DeclareVariableStatement).Declarations)
                    End If
                End If
                For Each d In decl
                    f.Vars(d.VariableName.Value) = New Var With {.T = DeclType(d.DataType, 1)}
                Next
                For i = 2 To ps.Count - 1
                    Dim n = If(ps(i).Variable IsNot Nothing, ps(i).Variable.Name, If(i - 2 < decl.Count, decl(i - 2).VariableName.Value, Nothing))
                    Dim v As Var = Nothing
                    If n Is Nothing OrElse Not f.Vars.TryGetValue(n, v) Then Throw Err(8145, $"{n} is not a parameter for procedure sp_executesql.")
                    Dim x = Eval(ps(i).ParameterValue)
                    v.Value = CastValue(x.V, v.T, 0, x.T)
                Next
                RunBatch(stmt, f)
                For i = 2 To ps.Count - 1
                    If ps(i).IsOutput AndAlso TypeOf ps(i).ParameterValue Is VariableReference Then
                        Dim n = If(ps(i).Variable IsNot Nothing, ps(i).Variable.Name, decl(i - 2).VariableName.Value)
                        SetVar(CType(ps(i).ParameterValue, VariableReference).Name, f.Vars(n).Value, f.Vars(n).T)
                    End If
                Next
            Case "xp_fixeddrives"
                Dim d As New DriveInfo(Eng.Folder)
                ' This always returns a single row for drive "C", holding the free megabytes of
                ' the volume that contains the data folder, whatever drives exist. SQL Server's
                ' xp_fixeddrives returns one row for each fixed drive.
                Emit(New List(Of Object()) From {New Object() {"C", d.AvailableFreeSpace \ 1048576}}, New List(Of (N As String, T As ResultColumn)) From {("drive", Typ("char(1)")), ("MB free", Typ("int"))})
            Case Else
                ' Only sp_executesql and xp_fixeddrives are known here. Any other procedure name,
                ' system procedures such as sp_who included, gives 2812, while SQL Server would
                ' run it.
                Throw Err(2812, $"Could not find stored procedure '{name}'.")
        End Select
    End Sub
End Class
