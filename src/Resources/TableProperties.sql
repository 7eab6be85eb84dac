-- TableProperties: the tables and views of a database with their row counts and last change (placeholders QUERYTYPE, DATABASENAME)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;
DECLARE @sql nvarchar(4000);

-- TableProperties: schema, 'Table'/'View', name, rows (tables: from sys.partitions; views: NULL), last change.
IF @QueryType = N'TableProperties'
BEGIN
    SET @sql = N'SELECT s.name AS SchemaName, CASE o.type WHEN ''U'' THEN N''Table'' ELSE N''View'' END AS ObjectType, o.name AS ObjectName, '
        + N'CASE o.type WHEN ''U'' THEN ISNULL((SELECT SUM(p.rows) FROM ' + QUOTENAME(@DatabaseName) + N'.sys.partitions p '
        + N'WHERE p.object_id = o.object_id AND p.index_id IN (0, 1)), 0) END AS TotalRows, o.modify_date AS LastUpdated '
        + N'FROM ' + QUOTENAME(@DatabaseName) + N'.sys.objects o JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.schemas s ON s.schema_id = o.schema_id '
        + N'WHERE o.type IN (''U'', ''V'') ORDER BY s.name, o.name';
    EXEC sp_executesql @sql;
END
