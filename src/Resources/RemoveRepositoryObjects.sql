-- RemoveRepositoryObjects: drops every object of schema SQLLocator and of the SQLLocatorProject<ID> schemas in a database, then those schemas (placeholder <<DATABASENAME>>)
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;
DECLARE @sql nvarchar(max), @ID int, @SchemaName nvarchar(128), @ObjectName nvarchar(128), @ObjectType nvarchar(2);
DECLARE @Object TABLE (ID int IDENTITY(1, 1) PRIMARY KEY, SchemaName nvarchar(128), ObjectName nvarchar(128), ObjectType nvarchar(2));
DECLARE @Schema TABLE (ID int IDENTITY(1, 1) PRIMARY KEY, SchemaName nvarchar(128));

-- Views, procedures and functions first, then the tables.
SET @sql = N'SELECT s.name, o.name, o.type FROM ' + QUOTENAME(@DatabaseName) + N'.sys.objects o
    JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.schemas s ON s.schema_id = o.schema_id
    WHERE (s.name = N''SQLLocator'' OR s.name LIKE N''SQLLocatorProject%'') AND o.type IN (''V'', ''P'', ''FN'', ''IF'', ''TF'', ''U'')
    ORDER BY CASE WHEN o.type = ''U'' THEN 1 ELSE 0 END, s.name, o.name';
INSERT INTO @Object (SchemaName, ObjectName, ObjectType) EXEC (@sql);

SET @ID = 0;
WHILE 1 = 1
BEGIN
    SET @SchemaName = NULL;
    SELECT TOP 1 @ID = ID, @SchemaName = SchemaName, @ObjectName = ObjectName, @ObjectType = ObjectType FROM @Object WHERE ID > @ID ORDER BY ID;
    IF @SchemaName IS NULL BREAK;
    SET @sql = N'USE ' + QUOTENAME(@DatabaseName) + N'; DROP '
        + CASE RTRIM(@ObjectType) WHEN N'U' THEN N'TABLE' WHEN N'V' THEN N'VIEW' WHEN N'P' THEN N'PROCEDURE' ELSE N'FUNCTION' END
        + N' ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@ObjectName) + N';';
    EXEC (@sql);
END

SET @sql = N'SELECT name FROM ' + QUOTENAME(@DatabaseName) + N'.sys.schemas WHERE name = N''SQLLocator'' OR name LIKE N''SQLLocatorProject%''';
INSERT INTO @Schema (SchemaName) EXEC (@sql);

SET @ID = 0;
WHILE 1 = 1
BEGIN
    SET @SchemaName = NULL;
    SELECT TOP 1 @ID = ID, @SchemaName = SchemaName FROM @Schema WHERE ID > @ID ORDER BY ID;
    IF @SchemaName IS NULL BREAK;
    SET @sql = N'USE ' + QUOTENAME(@DatabaseName) + N'; DROP SCHEMA ' + QUOTENAME(@SchemaName) + N';';
    EXEC (@sql);
END
