-- PermissionMaint: the login's permissions on the server, its databases and their tables and views (placeholders <<QUERYTYPE>>, <<DATABASENAME>>, <<OBJECTID>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;
DECLARE @ObjectID int;
SET @ObjectID = <<OBJECTID>>;
DECLARE @sql nvarchar(max);

-- GetCreateDatabaseOK: one row, 1 when the login may create databases, else 0.
IF @QueryType = N'GetCreateDatabaseOK'
BEGIN
    SELECT CASE WHEN HAS_PERMS_BY_NAME(NULL, NULL, N'CREATE ANY DATABASE') = 1 THEN 1 ELSE 0 END AS CreateDatabaseOK;
END

-- GetDatabasePermissions: one row a database (all when @DatabaseName is NULL), by name. Flags are 1/0; CanSelect is
-- 1 for SELECT on the database, 2 for access without it (object grants may still allow some); Repository is 1 where
-- the database holds SQLLocator.RepositorySetting.
IF @QueryType = N'GetDatabasePermissions'
BEGIN
    SELECT d.database_id AS DatabaseID, d.name AS DatabaseName,
        CASE WHEN HAS_PERMS_BY_NAME(d.name, N'DATABASE', N'ALTER ANY SCHEMA') = 1 THEN 1 ELSE 0 END AS AlterAnySchemas,
        CASE WHEN HAS_PERMS_BY_NAME(d.name, N'DATABASE', N'CREATE TABLE') = 1 THEN 1 ELSE 0 END AS CreateTables,
        CASE WHEN HAS_DBACCESS(d.name) = 1 THEN 1 ELSE 0 END AS HasAccess,
        CASE WHEN HAS_PERMS_BY_NAME(d.name, N'DATABASE', N'SELECT') = 1 THEN 1
             WHEN HAS_DBACCESS(d.name) = 1 THEN 2 ELSE 0 END AS CanSelect,
        CASE WHEN HAS_PERMS_BY_NAME(d.name, N'DATABASE', N'INSERT') = 1 THEN 1 ELSE 0 END AS CanInsert,
        CASE WHEN HAS_PERMS_BY_NAME(d.name, N'DATABASE', N'UPDATE') = 1 THEN 1 ELSE 0 END AS CanUpdate,
        CASE WHEN HAS_PERMS_BY_NAME(d.name, N'DATABASE', N'DELETE') = 1 THEN 1 ELSE 0 END AS CanDelete,
        CASE WHEN OBJECT_ID(QUOTENAME(d.name) + N'.SQLLocator.RepositorySetting') IS NULL THEN 0 ELSE 1 END AS Repository,
        CASE WHEN d.name IN (N'master', N'tempdb', N'model', N'msdb') THEN 1 ELSE 0 END AS SystemDatabaseInd,
        d.state_desc AS StateDesc, d.user_access_desc AS UserAccessDesc, d.is_read_only AS IsReadOnly
    FROM sys.databases d
    WHERE @DatabaseName IS NULL OR d.name = @DatabaseName
    ORDER BY d.name;
END

-- GetSelectableTables: the tables and views of @DatabaseName (or the one @ObjectID) that the login may SELECT, without
-- the repository's own: object ID, schema, 'Table' or 'View', name, rows.
IF @QueryType = N'GetSelectableTables'
BEGIN
    SET @sql = N'SELECT o.object_id, s.name, CASE WHEN o.type = ''U'' THEN N''Table'' ELSE N''View'' END, o.name,
        ISNULL((SELECT SUM(p.rows) FROM ' + QUOTENAME(@DatabaseName) + N'.sys.partitions p WHERE p.object_id = o.object_id AND p.index_id IN (0, 1)), 0)
    FROM ' + QUOTENAME(@DatabaseName) + N'.sys.objects o
    JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.schemas s ON s.schema_id = o.schema_id
    WHERE o.type IN (''U'', ''V'') AND o.is_ms_shipped = 0
      AND s.name <> N''SQLLocator'' AND s.name NOT LIKE N''SQLLocatorProject%''
      AND (@ObjectID IS NULL OR o.object_id = @ObjectID)
      AND HAS_PERMS_BY_NAME(QUOTENAME(@DatabaseName) + N''.'' + QUOTENAME(s.name) + N''.'' + QUOTENAME(o.name), N''OBJECT'', N''SELECT'') = 1
    ORDER BY s.name, o.name';
    EXEC sp_executesql @sql, N'@DatabaseName nvarchar(128), @ObjectID int', @DatabaseName = @DatabaseName, @ObjectID = @ObjectID;
END
