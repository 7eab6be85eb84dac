' SQL Server stand-in: names, the catalog (sys.* and INFORMATION_SCHEMA views computed from the SQLite files and the
' stand-in's own tables __objects, __schemas and __indexes in each file), DDL, and the catalog's functions.
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Partial Public Class Session
    ''' <summary>A table, view or catalog view a statement names.</summary>
    Friend Class TInfo
        Public Db As String, DbAlias As String, [Alias] As String, Schema As String, Name As String, SName As String, Sql As String
        Public Id As Integer, Type As String, Ident As String
        Public Cols As List(Of (N As String, T As ResultColumn))
    End Class

    Friend Class CatView
        Public Cols As List(Of (N As String, T As ResultColumn)), Sql As String
    End Class

    ''' <summary>The metadata tables of a database file (and of the session's temp schema).</summary>
    Friend Const MetaSql As String =
        "CREATE TABLE IF NOT EXISTS {p}__objects(object_id INTEGER PRIMARY KEY, name TEXT COLLATE CI, schema_id INT, schema_name TEXT COLLATE CI, type TEXT, type_desc TEXT, parent_object_id INT, sqlite_name TEXT COLLATE CI, create_date TEXT, modify_date TEXT, ident_col TEXT COLLATE CI, ident_seed INT, ident_incr INT, ident_value INT, col_types TEXT);" &
        "CREATE TABLE IF NOT EXISTS {p}__schemas(schema_id INTEGER PRIMARY KEY, name TEXT COLLATE CI UNIQUE);" &
        "CREATE TABLE IF NOT EXISTS {p}__indexes(object_id INT, index_id INT, name TEXT COLLATE CI, sqlite_name TEXT, is_primary_key INT, is_unique INT, is_unique_constraint INT);" &
        "CREATE TABLE IF NOT EXISTS {p}__db(database_id INT, create_date TEXT);"

    Private Shared ReadOnly Catalog As New Dictionary(Of String, CatView)(StringComparer.OrdinalIgnoreCase)
    Private Shared Sub Cat(name As String, cols As String, sql As String)
        Catalog(name) = New CatView With {.Sql = sql, .Cols = Regex.Matches(cols, "(\w+)\s+(\w+(?:\([\d,]+\))?)").Select(Function(m) (m.Groups(1).Value, Typ(m.Groups(2).Value))).ToList()}
    End Sub

    Private Const ObjCols As String = "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, is_published bit, is_schema_published bit"
    Private Const ObjSel As String = "SELECT name, object_id, NULL AS principal_id, schema_id, parent_object_id, type, type_desc, create_date, modify_date, 0 AS is_ms_shipped, 0 AS is_published, 0 AS is_schema_published"

    ' The catalog views: columns (SQL Server types) and SQLite text. {db}: the database's alias, {dbs}: its alias as text,
    ' {dbname}, {dbid}; {sys.x}: another view; {databases}, {files}, {logins}, {types}: VALUES lists made when rendered.
    Shared Sub New()
        Cat("sys.$objects", "object_id int, name sysname, schema_id int, schema_name sysname, type char(2), type_desc nvarchar(60), parent_object_id int, sqlite_name nvarchar(300), create_date datetime, modify_date datetime, ident_col sysname, ident_seed bigint, ident_incr bigint, ident_value bigint, col_types nvarchar(max), dbs sysname",
            "SELECT o.*, {dbs} AS dbs FROM {db}.__objects o")
        Cat("sys.$indexes", "object_id int, index_id int, name sysname, sqlite_name sysname, is_primary_key bit, is_unique bit, is_unique_constraint bit, dbs sysname", "SELECT i.*, {dbs} AS dbs FROM {db}.__indexes i")
        Cat("sys.$schemas", "name sysname, schema_id int", "SELECT name, schema_id FROM {db}.__schemas")
        Cat("sys.$cols", "object_id int, table_name sysname, schema_name sysname, object_type char(2), name sysname, column_id int, ty nvarchar(200), nn int, dflt nvarchar(4000), is_identity int",
            "SELECT o.object_id, o.name AS table_name, o.schema_name, o.type AS object_type, c.name, c.cid + 1 AS column_id, CASE WHEN o.type = 'V' THEN coalesce(t_x_item(o.col_types, c.cid), c.type) ELSE c.type END AS ty, c.""notnull"" AS nn, c.dflt_value AS dflt, CASE WHEN c.name = o.ident_col THEN 1 ELSE 0 END AS is_identity FROM {sys.$objects} o JOIN pragma_table_xinfo(o.sqlite_name, o.dbs) c WHERE o.type IN ('U','V')")
        Cat("sys.objects", ObjCols, ObjSel & " FROM {sys.$objects}")
        Cat("sys.tables", ObjCols & ", lob_data_space_id int, max_column_id_used int, uses_ansi_nulls bit, is_replicated bit, is_tracked_by_cdc bit, lock_escalation_desc nvarchar(60)",
            ObjSel & ", 0, (SELECT count(*) FROM pragma_table_xinfo(sqlite_name, dbs)), 1, 0, 0, 'TABLE' FROM {sys.$objects} WHERE type = 'U'")
        Cat("sys.views", ObjCols & ", is_replicated bit, has_opaque_metadata bit, with_check_option bit", ObjSel & ", 0, 0, 0 FROM {sys.$objects} WHERE type = 'V'")
        ' Only dbo, guest, INFORMATION_SCHEMA, sys and the schemas stored in __schemas are listed.
        ' SQL Server's sys.schemas also holds a schema for each fixed database role, such as
        ' db_owner at schema_id 16384.
        Cat("sys.schemas", "name sysname, schema_id int, principal_id int",
            "SELECT name, schema_id, 1 AS principal_id FROM (SELECT 'dbo' AS name, 1 AS schema_id UNION ALL SELECT 'guest', 2 UNION ALL SELECT 'INFORMATION_SCHEMA', 3 UNION ALL SELECT 'sys', 4 UNION ALL SELECT name, schema_id FROM {sys.$schemas})")
        Cat("sys.columns", "object_id int, name sysname, column_id int, system_type_id tinyint, user_type_id int, max_length smallint, precision tinyint, scale tinyint, collation_name sysname, is_nullable bit, is_ansi_padded bit, is_rowguidcol bit, is_identity bit, is_computed bit, is_filestream bit, is_replicated bit, is_xml_document bit, default_object_id int, rule_object_id int",
            "SELECT object_id, name, column_id, t_x_ti(ty, 'sid'), t_x_ti(ty, 'sid'), t_x_ti(ty, 'len'), t_x_ti(ty, 'prec'), t_x_ti(ty, 'scale'), CASE WHEN t_x_ti(ty, 'str') = 1 THEN 'SQL_Latin1_General_CP1_CI_AS' END, CASE WHEN nn = 1 OR is_identity = 1 THEN 0 ELSE 1 END, 1, 0, is_identity, 0, 0, 0, 0, 0, 0 FROM {sys.$cols}")
        Cat("sys.types", "name sysname, system_type_id tinyint, user_type_id int, schema_id int, principal_id int, max_length smallint, precision tinyint, scale tinyint, collation_name sysname, is_nullable bit, is_user_defined bit, is_assembly_type bit, default_object_id int, rule_object_id int",
            "SELECT column1, column2, column3, 4, NULL, column4, column5, column6, column7, 1, 0, 0, 0, 0 FROM (VALUES {types})")
        Cat("sys.indexes", "object_id int, name sysname, index_id int, type tinyint, type_desc nvarchar(60), is_unique bit, data_space_id int, ignore_dup_key bit, is_primary_key bit, is_unique_constraint bit, fill_factor tinyint, is_padded bit, is_disabled bit, is_hypothetical bit, allow_row_locks bit, allow_page_locks bit",
            "SELECT object_id, name, index_id, CASE WHEN index_id = 1 THEN 1 ELSE 2 END, CASE WHEN index_id = 1 THEN 'CLUSTERED' ELSE 'NONCLUSTERED' END, is_unique, 1, 0, is_primary_key, is_unique_constraint, 0, 0, 0, 0, 1, 1 FROM {sys.$indexes} " &
            "UNION ALL SELECT object_id, NULL, 0, 0, 'HEAP', 0, 1, 0, 0, 0, 0, 0, 0, 0, 1, 1 FROM {sys.$objects} WHERE type = 'U' AND object_id NOT IN (SELECT object_id FROM {sys.$indexes} WHERE index_id = 1)")
        Cat("sys.index_columns", "object_id int, index_id int, index_column_id int, column_id int, key_ordinal tinyint, partition_ordinal tinyint, is_descending_key bit, is_included_column bit",
            "SELECT i.object_id, i.index_id, c.seqno + 1, c.cid + 1, c.seqno + 1, 0, c.""desc"", 0 FROM {sys.$indexes} i JOIN pragma_index_xinfo(i.sqlite_name, i.dbs) c WHERE c.key = 1")
        ' is_system_named is always 0 here, even for a constraint whose name AddIndex generated.
        ' SQL Server gives 1 for names it generated itself.
        Cat("sys.key_constraints", ObjCols & ", unique_index_id int, is_system_named bit",
            "SELECT o.name, o.object_id, NULL, o.schema_id, o.parent_object_id, o.type, o.type_desc, o.create_date, o.modify_date, 0, 0, 0, i.index_id, 0 FROM {sys.$objects} o JOIN {sys.$indexes} i ON i.object_id = o.parent_object_id AND i.name = o.name WHERE o.type IN ('PK','UQ')")
        Cat("sys.partitions", "partition_id bigint, object_id int, index_id int, partition_number int, hobt_id bigint, rows bigint, data_compression tinyint, data_compression_desc nvarchar(60)",
            "SELECT i.object_id * 256 + i.index_id, i.object_id, i.index_id, 1, i.object_id * 256 + i.index_id, t_x_rowcount(o.dbs, o.sqlite_name), 0, 'NONE' FROM {sys.indexes} i JOIN {sys.$objects} o ON o.object_id = i.object_id")
        ' Page counts are estimated from the row count alone, taking each row as 64 bytes in
        ' 8192-byte pages and rounding up: 100 rows give (6400 + 8191) / 8192 = 1 page. Used and
        ' reserved counts get that same value, and LOB and row-overflow counts are 0. SQL Server
        ' instead reports the pages actually allocated.
        Cat("sys.dm_db_partition_stats", "partition_id bigint, object_id int, index_id int, partition_number int, in_row_data_page_count bigint, in_row_used_page_count bigint, in_row_reserved_page_count bigint, lob_used_page_count bigint, lob_reserved_page_count bigint, row_overflow_used_page_count bigint, row_overflow_reserved_page_count bigint, used_page_count bigint, reserved_page_count bigint, row_count bigint",
            "SELECT partition_id, object_id, index_id, 1, pg, pg, pg, 0, 0, 0, 0, pg, pg, ""rows"" FROM (SELECT p.*, (p.""rows"" * 64 + 8191) / 8192 AS pg FROM {sys.partitions} p)")
        ' Every database shows the same fixed settings here: compatibility level, collation, owner
        ' sid, SIMPLE recovery, ONLINE and MULTI_USER. SQL Server shows each database's own
        ' settings.
        Cat("sys.databases", "name sysname, database_id int, source_database_id int, owner_sid varbinary(85), create_date datetime, compatibility_level tinyint, collation_name sysname, user_access tinyint, user_access_desc nvarchar(60), is_read_only bit, is_auto_close_on bit, is_auto_shrink_on bit, state tinyint, state_desc nvarchar(60), is_in_standby bit, recovery_model tinyint, recovery_model_desc nvarchar(60), is_fulltext_enabled bit, is_trustworthy_on bit",
            "SELECT column1, column2, NULL, X'01', column3, 100, 'SQL_Latin1_General_CP1_CI_AS', 0, 'MULTI_USER', 0, 0, 0, 0, 'ONLINE', 0, 3, 'SIMPLE', 0, 0 FROM (VALUES {databases})")
        Cat("sys.master_files", "database_id int, file_id int, type tinyint, type_desc nvarchar(60), data_space_id int, name sysname, physical_name nvarchar(260), state_desc nvarchar(60), size int, max_size int, growth int, is_percent_growth bit",
            "SELECT column1, column2, column3, CASE column3 WHEN 0 THEN 'ROWS' ELSE 'LOG' END, 1 - column3, column4, column5, 'ONLINE', column6, -1, 128, 0 FROM (VALUES {files})")
        Cat("sys.database_files", "file_id int, type tinyint, type_desc nvarchar(60), data_space_id int, name sysname, physical_name nvarchar(260), state_desc nvarchar(60), size int, max_size int, growth int, is_percent_growth bit",
            "SELECT file_id, type, type_desc, data_space_id, name, physical_name, state_desc, size, max_size, growth, is_percent_growth FROM {sys.master_files} WHERE database_id = {dbid}")
        ' Only SQL logins are listed, with sa first and fixed creation dates. SQL Server's
        ' sys.server_principals also holds fixed server roles such as sysadmin and other kinds of
        ' principals.
        Cat("sys.server_principals", "name sysname, principal_id int, sid varbinary(85), type char(1), type_desc nvarchar(60), is_disabled int, create_date datetime, modify_date datetime, default_database_name sysname, default_language_name sysname",
            "SELECT column1, column2, X'01', 'S', 'SQL_LOGIN', 0, '2010-04-02 17:35:08.000', '2010-04-02 17:35:08.000', 'master', 'us_english' FROM (VALUES {logins})")
        ' Apart from public, the four fixed users and one user per login other than sa, db_owner
        ' is the only fixed role listed. SQL Server also lists the other fixed database roles,
        ' such as db_datareader and db_datawriter.
        Cat("sys.database_principals", "name sysname, principal_id int, type char(1), type_desc nvarchar(60), default_schema_name sysname, create_date datetime, modify_date datetime, owning_principal_id int, sid varbinary(85), is_fixed_role bit",
            "SELECT name, pid, type, type_desc, sch, '2003-04-08 09:10:42.287', '2003-04-08 09:10:42.287', NULL, X'01', fixed FROM (SELECT 'public' AS name, 0 AS pid, 'R' AS type, 'DATABASE_ROLE' AS type_desc, NULL AS sch, 0 AS fixed " &
            "UNION ALL SELECT 'dbo', 1, 'S', 'SQL_USER', 'dbo', 0 UNION ALL SELECT 'guest', 2, 'S', 'SQL_USER', 'guest', 0 UNION ALL SELECT 'INFORMATION_SCHEMA', 3, 'S', 'SQL_USER', NULL, 0 UNION ALL SELECT 'sys', 4, 'S', 'SQL_USER', NULL, 0 " &
            "UNION ALL SELECT column1, column2 + 4, 'S', 'SQL_USER', 'dbo', 0 FROM (VALUES {logins}) WHERE column1 <> 'sa' UNION ALL SELECT 'db_owner', 16384, 'R', 'DATABASE_ROLE', NULL, 1)")
        Cat("INFORMATION_SCHEMA.TABLES", "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, TABLE_TYPE varchar(10)",
            "SELECT {dbname}, schema_name, name, CASE type WHEN 'U' THEN 'BASE TABLE' ELSE 'VIEW' END FROM {sys.$objects} WHERE type IN ('U','V')")
        ' Every string column reports the character set UNICODE here. SQL Server reports UNICODE
        ' only for nchar, nvarchar and ntext, and a code-page set such as iso_1 for the other
        ' character types.
        Cat("INFORMATION_SCHEMA.COLUMNS", "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, COLUMN_NAME sysname, ORDINAL_POSITION int, COLUMN_DEFAULT nvarchar(4000), IS_NULLABLE varchar(3), DATA_TYPE nvarchar(128), CHARACTER_MAXIMUM_LENGTH int, CHARACTER_OCTET_LENGTH int, NUMERIC_PRECISION tinyint, NUMERIC_PRECISION_RADIX smallint, NUMERIC_SCALE int, DATETIME_PRECISION smallint, CHARACTER_SET_NAME sysname, COLLATION_NAME sysname",
            "SELECT {dbname}, schema_name, table_name, name, column_id, '(' || replace(dflt, 't_', '') || ')', CASE WHEN nn = 1 OR is_identity = 1 THEN 'NO' ELSE 'YES' END, t_x_ti(ty, 'name'), t_x_ti(ty, 'chars'), CASE WHEN t_x_ti(ty, 'str') = 1 THEN t_x_ti(ty, 'len') END, " &
            "CASE WHEN t_x_ti(ty, 'prec') > 0 AND t_x_ti(ty, 'sid') NOT IN (40, 42, 58, 61) THEN t_x_ti(ty, 'prec') END, CASE WHEN t_x_ti(ty, 'sid') IN (59, 62) THEN 2 WHEN t_x_ti(ty, 'prec') > 0 AND t_x_ti(ty, 'sid') NOT IN (40, 42, 58, 61) THEN 10 END, " &
            "CASE WHEN t_x_ti(ty, 'prec') > 0 AND t_x_ti(ty, 'sid') NOT IN (40, 42, 58, 59, 61, 62) THEN t_x_ti(ty, 'scale') END, CASE WHEN t_x_ti(ty, 'sid') IN (40, 42, 58, 61) THEN t_x_ti(ty, 'scale') END, CASE WHEN t_x_ti(ty, 'str') = 1 THEN 'UNICODE' END, " &
            "CASE WHEN t_x_ti(ty, 'str') = 1 THEN 'SQL_Latin1_General_CP1_CI_AS' END FROM {sys.$cols}")
        Cat("INFORMATION_SCHEMA.TABLE_CONSTRAINTS", "CONSTRAINT_CATALOG nvarchar(128), CONSTRAINT_SCHEMA nvarchar(128), CONSTRAINT_NAME sysname, TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, CONSTRAINT_TYPE varchar(11), IS_DEFERRABLE varchar(2), INITIALLY_DEFERRED varchar(2)",
            "SELECT {dbname}, o.schema_name, o.name, {dbname}, t.schema_name, t.name, CASE o.type WHEN 'PK' THEN 'PRIMARY KEY' ELSE 'UNIQUE' END, 'NO', 'NO' FROM {sys.$objects} o JOIN {sys.$objects} t ON t.object_id = o.parent_object_id WHERE o.type IN ('PK','UQ')")
        Cat("INFORMATION_SCHEMA.KEY_COLUMN_USAGE", "CONSTRAINT_CATALOG nvarchar(128), CONSTRAINT_SCHEMA nvarchar(128), CONSTRAINT_NAME sysname, TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, COLUMN_NAME sysname, ORDINAL_POSITION int",
            "SELECT {dbname}, o.schema_name, o.name, {dbname}, t.schema_name, t.name, c.name, c.seqno + 1 FROM {sys.$objects} o JOIN {sys.$objects} t ON t.object_id = o.parent_object_id " &
            "JOIN {sys.$indexes} i ON i.object_id = t.object_id AND i.name = o.name JOIN pragma_index_xinfo(i.sqlite_name, i.dbs) c WHERE c.key = 1 AND o.type IN ('PK','UQ')")
    End Sub

    ''' <summary>A catalog view's SQLite text for a database; tempdb's also shows the session's temp tables.</summary>
    Friend Function CatSql(sql As String, db As String) As String
        Dim info = Eng.Find(db)
        sql = Regex.Replace(sql, "\{((?:sys|INFORMATION_SCHEMA)\.\$?\w+)\}", Function(m) CatRef(Catalog(m.Groups(1).Value), db))
        If sql.Contains("{db}") Then
            Dim one = sql.Replace("{db}", Att(db)).Replace("{dbs}", Lit(info.Name))
            sql = If(info.Id = 2, one & " UNION ALL " & sql.Replace("{db}", "temp").Replace("{dbs}", "'temp'"), one)
        End If
        sql = sql.Replace("{dbname}", Lit(info.Name)).Replace("{dbid}", info.Id.ToString())
        If sql.Contains("{databases}") Then sql = sql.Replace("{databases}", String.Join(", ", Eng.List().Select(Function(d) $"({Lit(d.Name)}, {d.Id}, {Lit(d.Created)})")))
        If sql.Contains("{files}") Then
            sql = sql.Replace("{files}", String.Join(", ", Eng.List().Select(Function(d) $"({d.Id}, 1, 0, {Lit(d.Name)}, {Lit(d.Path)}, {Pages(d.Path, 8)}), ({d.Id}, 2, 1, {Lit(d.Name & "_log")}, {Lit(d.Path & "-wal")}, {Pages(d.Path & "-wal", 64)})")))
        End If
        If sql.Contains("{logins}") Then
            Dim names = {"sa"}.Concat(Eng.Logins.Keys.Where(Function(k) Not k.Equals("sa", StringComparison.OrdinalIgnoreCase))).ToList()
            sql = sql.Replace("{logins}", String.Join(", ", names.Select(Function(n, i) $"({Lit(n)}, {If(i = 0, 1, 255 + i)})")))
        End If
        If sql.Contains("{types}") Then
            sql = sql.Replace("{types}", String.Join(", ", Types.Where(Function(t) t.Key <> "sysname").Select(Function(t) $"({Lit(t.Key)}, {t.Value.Id}, {t.Value.Id}, {If(t.Value.Len = 0, 8000, t.Value.Len)}, {t.Value.Prec}, {t.Value.Scale}, {If(t.Value.Len = 0 AndAlso t.Value.T <> SqlType.VarBinary, "'SQL_Latin1_General_CP1_CI_AS'", "NULL")})")) &
                ", ('sysname', 231, 256, 256, 0, 0, 'SQL_Latin1_General_CP1_CI_AS')")
        End If
        Return sql
    End Function

    ''' <summary>A catalog view as a subquery whose columns bear the view's names.</summary>
    Private Function CatRef(cv As CatView, db As String) As String
        Return "(SELECT " & String.Join(", ", cv.Cols.Select(Function(c) "NULL AS " & Q(c.N))) & " WHERE 0 UNION ALL " & CatSql(cv.Sql, db) & ")"
    End Function

    Private Shared Function Pages(path As String, least As Long) As Long
        Return Math.Max(least, If(IO.File.Exists(path), New IO.FileInfo(path).Length \ 8192, 0))
    End Function

    ' ---- names ----

    Friend Function Resolve(n As SchemaObjectName, Optional must As Boolean = True) As TInfo
        Return ResolveName(n.DatabaseIdentifier?.Value, n.SchemaIdentifier?.Value, n.BaseIdentifier.Value, must)
    End Function

    ''' <summary>Finds a table, view or catalog view by its parts; with must, a missing one is error 208.</summary>
    Friend Function ResolveName(db As String, sch As String, name As String, must As Boolean) As TInfo
        Dim shown = String.Join(".", {db, sch, name}.Where(Function(x) x IsNot Nothing))
        If name.StartsWith("#") Then db = "temp" : sch = "dbo"
        If String.IsNullOrEmpty(db) Then db = Cur.Db
        If db <> "temp" Then
            Dim info = Eng.Find(db)
            If info Is Nothing Then Throw Err(208, $"Invalid object name '{shown}'.")
            db = info.Name
            If String.Equals(sch, "sys", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(sch, "INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) Then
                Dim cv As CatView = Nothing
                If name.StartsWith("$") OrElse Not Catalog.TryGetValue(sch & "." & name, cv) Then Throw Err(208, $"Invalid object name '{shown}'.")
                Return New TInfo With {.Db = db, .Schema = sch, .Name = name, .Sql = CatRef(cv, db), .Cols = cv.Cols, .Type = "S"}
            End If
        End If
        If String.IsNullOrEmpty(sch) Then sch = "dbo"
        Dim t As New TInfo With {.Db = db, .DbAlias = db, .Alias = Att(db), .Schema = sch, .Name = name, .SName = sch & "." & name}
        t.Sql = If(ViewDb IsNot Nothing AndAlso ViewDb = db, "", t.Alias & ".") & Q(t.SName)
        Return Load(t, must, shown)
    End Function

    ''' <summary>Reads a table's or view's id, identity and columns; Id stays 0 when there is none.</summary>
    Friend Function Load(t As TInfo, must As Boolean, shown As String) As TInfo
        Dim r = Meta($"SELECT object_id, type, ident_col, col_types FROM {t.Alias}.__objects WHERE sqlite_name = @a0 AND type IN ('U','V')", t.SName)
        If r.Count = 0 Then
            If must Then Throw Err(208, $"Invalid object name '{shown}'.")
            Return t
        End If
        t.Id = CInt(r(0)(0)) : t.Type = CStr(r(0)(1)) : t.Ident = TryCast(r(0)(2), String)
        Dim ctypes = If(TryCast(r(0)(3), String), "").Split("|"c)
        t.Cols = Meta($"SELECT name, type FROM pragma_table_xinfo(@a0, {Lit(t.DbAlias)})", t.SName).
            Select(Function(c, i) (CStr(c(0)), If(t.Type = "V" AndAlso i < ctypes.Length, Typ(ctypes(i)), Typ(CStr(c(1)))))).ToList()
        Return t
    End Function

    Friend Function TableVar(name As String) As TInfo
        Dim v = GetVar(name)
        If v.Table Is Nothing Then Throw Err(1087, $"Must declare the table variable ""{name}"".")
        Return v.Table
    End Function

    ''' <summary>"[db].[schema].[name]" split into its parts (db, schema, name); empty parts are Nothing.</summary>
    Friend Shared Function SplitName(s As String) As String()
        Dim parts = Regex.Matches(s.Trim(), "(\[(?:[^\]]|\]\])*\]|""(?:[^""]|"""")*""|[^.]*)(\.|$)").Select(Function(m) m.Groups(1).Value).ToList()
        If parts.Count > 0 AndAlso parts.Last() = "" AndAlso Not s.EndsWith(".") Then parts.RemoveAt(parts.Count - 1)
        parts = parts.Select(Function(p) If(p.StartsWith("["), p.Substring(1, p.Length - 2).Replace("]]", "]"), If(p.StartsWith(""""), p.Substring(1, p.Length - 2).Replace("""""", """"), p))).ToList()
        While parts.Count < 3 : parts.Insert(0, "") : End While
        Return parts.Skip(parts.Count - 3).Select(Function(p) If(p = "", Nothing, p)).ToArray()
    End Function

    ' ---- DDL ----

    Private Function SchemaId(t As TInfo) As Integer
        Select Case t.Schema.ToLowerInvariant()
            Case "dbo" : Return 1
            Case "guest" : Return 2
        End Select
        Dim r = Meta($"SELECT schema_id FROM {t.Alias}.__schemas WHERE name = @a0", t.Schema)
        If r.Count = 0 Then Throw Err(2760, $"The specified schema name ""{t.Schema}"" either does not exist or you do not have permission to use it.")
        Return CInt(r(0)(0))
    End Function

    Private Function NewId(t As TInfo) As Integer
        Dim base = If(t.Db = "temp", 1000L, Eng.Find(t.Db).Id * 16777216L + 1000)
        Return CInt(Meta($"SELECT coalesce(max(object_id), {base}) + 1 FROM {t.Alias}.__objects")(0)(0))
    End Function

    Private Sub AddObject(t As TInfo, id As Integer, name As String, type As String, desc As String, parent As Integer, Optional ident As String = Nothing, Optional seed As Long = 1, Optional incr As Long = 1, Optional colTypes As String = Nothing)
        Dim now = DateTime.Now.ToString(DateFmt)
        Meta($"INSERT INTO {t.Alias}.__objects VALUES (@a0, @a1, @a2, @a3, @a4, @a5, @a6, @a7, @a8, @a8, @a9, @a10, @a11, NULL, @a12)",
             id, name, SchemaId(t), t.Schema, type, desc, parent, t.Schema & "." & name, now, ident, seed, incr, colTypes)
    End Sub

    ''' <summary>The SQLite declaration of a data type: as written, sysname as nvarchar(128), (n)(var)char as (n)(var)char(1).</summary>
    Private Function DeclText(dt As DataTypeReference) As String
        Dim t = DeclType(dt, 1)
        Dim s = TryCast(dt, SqlDataTypeReference)
        If s Is Nothing OrElse IsStr(t) OrElse t.Type = SqlType.VarBinary OrElse t.Type = SqlType.Decimal Then Return SqliteDecl(t)
        Return s.SqlDataTypeOption.ToString().ToLowerInvariant() & If(s.Parameters.Count > 0, "(" & String.Join(",", s.Parameters.Select(Function(l) l.Value)) & ")", "")
    End Function

    Private Function ColumnSql(c As ColumnDefinition, inPk As Boolean) As String
        ' A computed column is refused with an unsupported-feature error, whereas SQL Server
        ' accepts computed columns in CREATE TABLE.
        If c.ComputedColumnExpression IsNot Nothing Then Throw Unsupported(c)
        Dim decl = DeclText(c.DataType), t = Typ(decl)
        Dim nn = inPk OrElse c.Constraints.OfType(Of NullableConstraintDefinition)().Any(Function(k) Not k.Nullable)
        Dim s = Q(c.ColumnIdentifier.Value) & " " & decl & If(IsStr(t), " COLLATE CI", "") & If(nn AndAlso c.IdentityOptions Is Nothing, " NOT NULL", "")
        If c.DefaultConstraint IsNot Nothing Then
            Dim d = Ex(c.DefaultConstraint.Expression, New Scope(Nothing))
            s &= " DEFAULT (" & If(TypeOf c.DefaultConstraint.Expression Is Literal OrElse TypeOf c.DefaultConstraint.Expression Is UnaryExpression, d.S, Fit(d.S, d.T, t)) & ")"
        End If
        Return s
    End Function

    Private Shared Function Keys(def As TableDefinition) As List(Of (Name As String, Cols As List(Of String), Pk As Boolean))
        Dim r As New List(Of (Name As String, Cols As List(Of String), Pk As Boolean))
        For Each c In def.ColumnDefinitions
            For Each k In c.Constraints.OfType(Of UniqueConstraintDefinition)()
                r.Add((k.ConstraintIdentifier?.Value, New List(Of String) From {c.ColumnIdentifier.Value}, k.IsPrimaryKey))
            Next
        Next
        For Each k In def.TableConstraints.OfType(Of UniqueConstraintDefinition)()
            r.Add((k.ConstraintIdentifier?.Value, k.Columns.Select(Function(x) x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList(), k.IsPrimaryKey))
        Next
        Return r
    End Function

    Friend Sub CreateTable(t As TInfo, def As TableDefinition)
        If t.Id <> 0 Then Throw Err(2714, $"There is already an object named '{t.Name}' in the database.")
        SchemaId(t)
        Dim ks = Keys(def), pkCols = ks.Where(Function(k) k.Pk).SelectMany(Function(k) k.Cols).ToList()
        Dim defs = def.ColumnDefinitions.Select(Function(c) ColumnSql(c, pkCols.Contains(c.ColumnIdentifier.Value, StringComparer.OrdinalIgnoreCase))).ToList()
        Exec($"CREATE TABLE {t.Alias}.{Q(t.SName)} ({String.Join(", ", defs)})")
        Dim id = NewId(t), ic = def.ColumnDefinitions.FirstOrDefault(Function(c) c.IdentityOptions IsNot Nothing)
        If ic Is Nothing Then
            AddObject(t, id, t.Name, "U", "USER_TABLE", 0)
        Else
            Dim io = ic.IdentityOptions
            AddObject(t, id, t.Name, "U", "USER_TABLE", 0, ic.ColumnIdentifier.Value, If(io.IdentitySeed Is Nothing, 1, CLng(Eval(io.IdentitySeed).V)), If(io.IdentityIncrement Is Nothing, 1, CLng(Eval(io.IdentityIncrement).V)))
            Dim c = Q(ic.ColumnIdentifier.Value), tb = Q(t.SName), tr = If(t.Db = "temp", "TEMP TRIGGER ", "TRIGGER " & t.Alias & ".")
            Exec($"CREATE {tr}{Q(id & ".ident")} AFTER INSERT ON {tb} FOR EACH ROW WHEN NEW.{c} IS NULL BEGIN " &
                 $"UPDATE __objects SET ident_value = coalesce(ident_value + ident_incr, ident_seed) WHERE object_id = {id}; " &
                 $"UPDATE {tb} SET {c} = (SELECT ident_value FROM __objects WHERE object_id = {id}) WHERE rowid = NEW.rowid; END")
            Exec($"CREATE {tr}{Q(id & ".ident2")} AFTER INSERT ON {tb} FOR EACH ROW WHEN NEW.{c} IS NOT NULL BEGIN " &
                 $"UPDATE __objects SET ident_value = CASE WHEN ident_value IS NULL OR NEW.{c} > ident_value THEN NEW.{c} ELSE ident_value END WHERE object_id = {id}; END")
        End If
        t.Id = id
        For Each k In ks
            AddIndex(t, k.Name, k.Cols, k.Pk, True, True)
        Next
    End Sub

    Friend Sub AddIndex(t As TInfo, name As String, cols As List(Of String), pk As Boolean, constraint As Boolean, unique As Boolean)
        Dim n = CInt(Meta($"SELECT coalesce(max(index_id), 1) + 1 FROM {t.Alias}.__indexes WHERE object_id = @a0", t.Id)(0)(0))
        If name Is Nothing Then name = If(pk, "PK__", "UQ__") & Left(t.Name, 8) & "__" & (t.Id + n).ToString("X8")
        If constraint AndAlso Meta($"SELECT 1 FROM {t.Alias}.__objects WHERE name = @a0 AND schema_name = @a1", name, t.Schema).Count > 0 Then
            Throw Err(2714, $"There is already an object named '{name}' in the database.")
        End If
        If Meta($"SELECT 1 FROM {t.Alias}.__indexes WHERE object_id = @a0 AND name = @a1", t.Id, name).Count > 0 Then
            Throw Err(1913, $"The operation failed because an index or statistics with name '{name}' already exists on table '{t.Schema}.{t.Name}'.")
        End If
        If pk AndAlso Meta($"SELECT 1 FROM {t.Alias}.__indexes WHERE object_id = @a0 AND is_primary_key = 1", t.Id).Count > 0 Then
            Throw Err(1779, $"Table '{t.Name}' already has a primary key defined on it.")
        End If
        Dim sn = t.Id & "." & name
        Exec($"CREATE {If(unique, "UNIQUE ", "")}INDEX {t.Alias}.{Q(sn)} ON {Q(t.SName)} ({String.Join(", ", cols.Select(Function(c) Q(c)))})")
        Meta($"INSERT INTO {t.Alias}.__indexes VALUES (@a0, @a1, @a2, @a3, @a4, @a5, @a6)", t.Id, If(pk, 1, n), name, sn, If(pk, 1, 0), If(unique, 1, 0), If(constraint, 1, 0))
        If constraint Then AddObject(t, NewId(t), name, If(pk, "PK", "UQ"), If(pk, "PRIMARY_KEY_CONSTRAINT", "UNIQUE_CONSTRAINT"), t.Id)
    End Sub

    Friend Sub DropIndex(t As TInfo, name As String, quiet As Boolean)
        Dim r = Meta($"SELECT sqlite_name FROM {t.Alias}.__indexes WHERE object_id = @a0 AND name = @a1", t.Id, name)
        If r.Count = 0 Then
            If quiet Then Return
            Throw Err(3701, $"Cannot drop the index '{t.Schema}.{t.Name}.{name}', because it does not exist or you do not have permission.")
        End If
        Exec($"DROP INDEX {t.Alias}.{Q(CStr(r(0)(0)))}")
        Meta($"DELETE FROM {t.Alias}.__indexes WHERE object_id = @a0 AND name = @a1", t.Id, name)
        Meta($"DELETE FROM {t.Alias}.__objects WHERE parent_object_id = @a0 AND name = @a1", t.Id, name)
    End Sub

    Friend Sub DropObject(t As TInfo)
        Exec($"DROP {If(t.Type = "V", "VIEW", "TABLE")} {t.Alias}.{Q(t.SName)}")
        Meta($"DELETE FROM {t.Alias}.__objects WHERE object_id = @a0 OR parent_object_id = @a0", t.Id)
        Meta($"DELETE FROM {t.Alias}.__indexes WHERE object_id = @a0", t.Id)
    End Sub

    Friend Sub CreateView(name As SchemaObjectName, cols As IList(Of Identifier), sel As SelectStatement, alter As Boolean)
        Dim t = Resolve(name, False)
        If t.Id <> 0 AndAlso Not alter Then Throw Err(2714, $"There is already an object named '{t.Name}' in the database.")
        If t.Id = 0 AndAlso alter Then Throw Err(208, $"Invalid object name '{t.Name}'.")
        SchemaId(t)
        ViewDb = t.Db
        Dim qr As (S As String, Cols As List(Of (N As String, T As ResultColumn)))
        Dim sc As New Scope(Nothing), w As String
        Try
            w = Ctes(sel.WithCtesAndXmlNamespaces, sc)
            qr = Qry(sel.QueryExpression, sc)
        Finally
            ViewDb = Nothing
        End Try
        Dim types = String.Join("|", qr.Cols.Select(Function(c) TypeName(If(c.T, Typ("int")))))
        If alter Then Exec($"DROP VIEW {t.Alias}.{Q(t.SName)}")
        Exec($"CREATE VIEW {t.Alias}.{Q(t.SName)}{If(cols.Count > 0, "(" & String.Join(", ", cols.Select(Function(c) Q(c.Value))) & ")", "")} AS {w}{qr.S}")
        If alter Then
            Meta($"UPDATE {t.Alias}.__objects SET col_types = @a1, modify_date = @a2 WHERE object_id = @a0", t.Id, types, DateTime.Now.ToString(DateFmt))
        Else
            AddObject(t, NewId(t), t.Name, "V", "VIEW", 0, colTypes:=types)
        End If
    End Sub

    ''' <summary>ALTER SCHEMA s TRANSFER object.</summary>
    Friend Sub Transfer(schema As String, name As SchemaObjectName)
        Dim t = Resolve(name)
        Dim n As New TInfo With {.Db = t.Db, .Alias = t.Alias, .Schema = schema, .Name = t.Name}
        Dim sid = SchemaId(n)
        Exec($"ALTER TABLE {t.Alias}.{Q(t.SName)} RENAME TO {Q(schema & "." & t.Name)}")
        Meta($"UPDATE {t.Alias}.__objects SET schema_id = @a1, schema_name = @a2, sqlite_name = @a2 || '.' || name, modify_date = @a3 WHERE object_id = @a0 OR parent_object_id = @a0", t.Id, sid, schema, DateTime.Now.ToString(DateFmt))
    End Sub

    ' ---- the catalog's functions ----

    ''' <summary>Runs a query on a database: attached, through this session, else through a connection of its own.</summary>
    Private Function OnDb(db As String, sql As String, ParamArray args As Object()) As List(Of Object())
        Dim info = Eng.Find(db)
        If db = "temp" OrElse (info IsNot Nothing AndAlso AttGen.ContainsKey(info.Name) AndAlso AttGen(info.Name) = info.Gen) Then
            Return Meta(sql.Replace("{db}", If(db = "temp", "temp", Q(info.Name))).Replace("{dbs}", Lit(If(db = "temp", "temp", info.Name))), args)
        End If
        If info Is Nothing Then Return New List(Of Object())
        Using c = Engine.OpenFile(info.Path)
            Return Engine.Query(c, sql.Replace("{db}", "main").Replace("{dbs}", "'main'"), args)
        End Using
    End Function

    ''' <summary>
    ''' Names are looked up only in __objects. So a catalog view name such as sys.objects gives
    ''' Nothing here, where SQL Server's OBJECT_ID returns an id for it.
    ''' </summary>
    Friend Function ObjectId(name As String, type As String) As Object
        If name Is Nothing Then Return Nothing
        Dim p = SplitName(name)
        If p(2) Is Nothing Then Return Nothing
        Dim db = If(p(2).StartsWith("#"), "temp", If(p(0), Cur.Db))
        If db <> "temp" AndAlso Eng.Find(db) Is Nothing Then Return Nothing
        Dim r = OnDb(db, "SELECT object_id, type FROM {db}.__objects WHERE sqlite_name = @a0", If(db = "temp", "dbo", If(p(1), "dbo")) & "." & p(2))
        If r.Count = 0 OrElse (type IsNot Nothing AndAlso Not String.Equals(type.Trim(), CStr(r(0)(1)), StringComparison.OrdinalIgnoreCase)) Then Return Nothing
        Return r(0)(0)
    End Function

    ''' <summary>
    ''' Without a database id, an object id below 16777216 is taken to be in tempdb. SQL Server's
    ''' OBJECT_NAME and similar functions look only in the current database when no database id is
    ''' given.
    ''' </summary>
    Private Function DbOfId(id As Object, dbid As Object) As String
        If dbid IsNot Nothing Then Return Eng.List().FirstOrDefault(Function(d) d.Id = CLng(dbid))?.Name
        Return If(CLng(id) < 16777216, "temp", Cur.Db)
    End Function

    Friend Function ObjectName(a As Object(), col As String) As Object
        If a(0) Is Nothing Then Return Nothing
        Dim db = DbOfId(a(0), If(a.Length > 1, a(1), Nothing))
        If db Is Nothing Then Return Nothing
        Return OnDb(db, $"SELECT {col} FROM {{db}}.__objects WHERE object_id = @a0", a(0)).FirstOrDefault()?(0)
    End Function

    Private Shared ReadOnly FixedSchemas As String() = {"", "dbo", "guest", "INFORMATION_SCHEMA", "sys"}
    Friend Function SchemaName(a As Object()) As Object
        If a.Length = 0 Then Return "dbo"
        If a(0) Is Nothing Then Return Nothing
        If CLng(a(0)) < 5 Then Return If(CLng(a(0)) < 1, Nothing, FixedSchemas(CInt(a(0))))
        Return OnDb(Cur.Db, "SELECT name FROM {db}.__schemas WHERE schema_id = @a0", a(0)).FirstOrDefault()?(0)
    End Function
    Friend Function SchemaId(a As Object()) As Object
        If a.Length = 0 Then Return 1L
        Dim i = Array.FindIndex(FixedSchemas, Function(s) s.Equals(CStr(a(0)), StringComparison.OrdinalIgnoreCase))
        If i > 0 Then Return CLng(i)
        Return OnDb(Cur.Db, "SELECT schema_id FROM {db}.__schemas WHERE name = @a0", a(0)).FirstOrDefault()?(0)
    End Function

    Friend Function ObjectProperty(a As Object()) As Object
        If a(0) Is Nothing OrElse a(1) Is Nothing Then Return Nothing
        Dim db = DbOfId(a(0), Nothing)
        Dim r = OnDb(db, "SELECT type, (SELECT count(*) FROM {db}.__indexes WHERE object_id = @a0 AND is_primary_key = 1) FROM {db}.__objects WHERE object_id = @a0", a(0))
        If r.Count = 0 Then Return Nothing
        Dim type = CStr(r(0)(0))
        Select Case CStr(a(1)).ToLowerInvariant()
            Case "isusertable", "istable" : Return If(type = "U", 1L, 0L)
            Case "isview" : Return If(type = "V", 1L, 0L)
            Case "isprimarykey" : Return If(type = "PK", 1L, 0L)
            Case "tablehasprimarykey" : Return If(CLng(r(0)(1)) > 0, 1L, 0L)
            Case "ismsshipped", "issystemtable" : Return 0L
            Case "ownerid" : Return 1L
        End Select
        Return Nothing
    End Function

    Friend Function IdentCurrent(name As String) As Object
        Dim id = ObjectId(name, Nothing)
        If id Is Nothing Then Return Nothing
        Dim p = SplitName(name)
        Return OnDb(If(p(2).StartsWith("#"), "temp", If(p(0), Cur.Db)), "SELECT coalesce(ident_value, ident_seed) FROM {db}.__objects WHERE object_id = @a0", id).FirstOrDefault()?(0)
    End Function

    Friend Function DbName(a As Object()) As Object
        If a.Length = 0 Then Return Cur.Db
        Return If(a(0) Is Nothing, Nothing, Eng.List().FirstOrDefault(Function(d) d.Id = Convert.ToInt64(a(0)))?.Name)
    End Function
    Friend Function DbId(a As Object()) As Object
        Dim d = Eng.Find(If(a.Length = 0, Cur.Db, TryCast(a(0), String)))
        Return If(d Is Nothing, Nothing, CObj(CLng(d.Id)))
    End Function

    ''' <summary>
    ''' Every value except the machine name and process id is fixed, whereas SQL Server reports
    ''' those of the running instance. An unknown property name gives NULL in both.
    ''' </summary>
    Friend Function ServerProperty(p As String) As Object
        Select Case If(p, "").ToLowerInvariant()
            Case "productversion" : Return "10.50.1600.1"
            Case "productlevel" : Return "RTM"
            Case "edition" : Return "Developer Edition (64-bit)"
            Case "engineedition" : Return 3L
            Case "servername", "machinename" : Return Environment.MachineName
            Case "collation" : Return "SQL_Latin1_General_CP1_CI_AS"
            Case "isintegratedsecurityonly", "isclustered", "isfulltextinstalled", "issingleuser" : Return 0L
            Case "licensetype" : Return "DISABLED"
            Case "processid" : Return CLng(Environment.ProcessId)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Any property name not listed gives 0 here, where SQL Server's DATABASEPROPERTYEX gives NULL
    ''' for a name it does not know. The listed properties return the same fixed value for every
    ''' database.
    ''' </summary>
    Friend Function DatabaseProperty(db As String, p As String) As Object
        If Eng.Find(db) Is Nothing Then Return Nothing
        Select Case If(p, "").ToLowerInvariant()
            Case "status" : Return "ONLINE"
            Case "collation" : Return "SQL_Latin1_General_CP1_CI_AS"
            Case "recovery" : Return "SIMPLE"
            Case "useraccess" : Return "MULTI_USER"
            Case "updateability" : Return "READ_WRITE"
            Case "version" : Return 661L
        End Select
        Return 0L
    End Function

    ''' <summary>COL_NAME(object_id, column_id) or COL_LENGTH('table', 'column').</summary>
    Friend Function ColumnInfo(id As Object, colId As Object, names As Object(), field As String) As Object
        Dim db = Cur.Db
        If names IsNot Nothing Then
            If names(0) Is Nothing OrElse names(1) Is Nothing Then Return Nothing
            id = ObjectId(CStr(names(0)), Nothing)
            Dim p = SplitName(CStr(names(0)))
            db = If(p(2).StartsWith("#"), "temp", If(p(0), Cur.Db))
        ElseIf id IsNot Nothing Then
            db = DbOfId(id, Nothing)
        End If
        If id Is Nothing Then Return Nothing
        Dim r = OnDb(db, "SELECT c.name, c.type FROM {db}.__objects o JOIN pragma_table_xinfo(o.sqlite_name, {dbs}) c WHERE o.object_id = @a0 AND (c.cid = @a1 - 1 OR c.name = @a2)", id, colId, If(names Is Nothing, Nothing, names(1)))
        If r.Count = 0 Then Return Nothing
        Return If(field = "name", r(0)(0), TypeInfo(CStr(r(0)(1)), "len"))
    End Function

    Friend Function RowCountOf(dbs As String, name As String) As Object
        Return Meta($"SELECT count(*) FROM {If(dbs = "temp", "temp", Q(dbs))}.{Q(name)}")(0)(0)
    End Function
End Class
