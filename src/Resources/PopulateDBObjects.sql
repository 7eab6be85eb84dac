-- PopulateDBObjects: catalogues the tables/views of the project's chosen databases (or its specified subset) into SQLLocator.DBObject, with row counts and search-kind indicators (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @Kind char(1), @DateFilter int, @IncludeTables int, @IncludeViews int;
DECLARE @SchemaName nvarchar(128), @TableName nvarchar(128), @DatabaseName nvarchar(128), @LastDBObjectID int, @sql nvarchar(max);
DECLARE @Object TABLE (SourceObjectID int, OwnerName nvarchar(128), ObjectName nvarchar(128), ObjectType nvarchar(10), RowsCount bigint);
DECLARE @Column TABLE (SourceObjectID int, TypeName nvarchar(128));

SELECT @Kind = SearchKind, @DateFilter = DateFilter, @IncludeTables = IncludeTables, @IncludeViews = IncludeViews
FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;
IF @Kind IS NULL
    RETURN;
UPDATE SQLLocator.Project SET LastRanDate = GETDATE() WHERE ProjectID = @ProjectID;

-- The previous run's stored rows and catalogue go.
SET @SchemaName = N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(20));
SET @LastDBObjectID = 0;
WHILE 1 = 1
BEGIN
    SET @TableName = NULL;
    SELECT TOP 1 @LastDBObjectID = DBObjectID, @TableName = DataTableName FROM SQLLocator.DBObject
    WHERE ProjectID = @ProjectID AND DBObjectID > @LastDBObjectID AND DataTableName IS NOT NULL ORDER BY DBObjectID;
    IF @TableName IS NULL BREAK;
    IF OBJECT_ID(QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName)) IS NOT NULL
    BEGIN
        SET @sql = N'DROP TABLE ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName);
        EXEC (@sql);
    END
END
DELETE c FROM SQLLocator.DBObjectIndexColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID WHERE o.ProjectID = @ProjectID;
DELETE c FROM SQLLocator.DBObjectColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID WHERE o.ProjectID = @ProjectID;
DELETE FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID;

SET @DatabaseName = N'';
WHILE 1 = 1
BEGIN
    SET @TableName = NULL;
    SELECT TOP 1 @TableName = DatabaseName FROM SQLLocator.ProjectDatabase
    WHERE ProjectID = @ProjectID AND DatabaseName > @DatabaseName ORDER BY DatabaseName;
    IF @TableName IS NULL BREAK;
    SET @DatabaseName = @TableName;
    IF EXISTS (SELECT 1 FROM sys.databases WHERE name = @DatabaseName)
    BEGIN
        DELETE FROM @Object;
        DELETE FROM @Column;
        SET @sql = N'SELECT o.object_id, s.name, o.name, CASE WHEN o.type = ''U'' THEN N''Table'' ELSE N''View'' END,
            (SELECT SUM(p.rows) FROM ' + QUOTENAME(@DatabaseName) + N'.sys.partitions p WHERE p.object_id = o.object_id AND p.index_id IN (0, 1) AND o.type = ''U'')
        FROM ' + QUOTENAME(@DatabaseName) + N'.sys.objects o JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.schemas s ON s.schema_id = o.schema_id
        WHERE o.is_ms_shipped = 0 AND ((o.type = ''U'' AND @IncludeTables = 1) OR (o.type = ''V'' AND @IncludeViews = 1))
            AND s.name <> N''SQLLocator'' AND s.name NOT LIKE N''SQLLocatorProject%''';
        INSERT INTO @Object (SourceObjectID, OwnerName, ObjectName, ObjectType, RowsCount)
        EXEC sp_executesql @sql, N'@IncludeTables int, @IncludeViews int', @IncludeTables = @IncludeTables, @IncludeViews = @IncludeViews;

        -- A project with specified tables/views searches only those.
        IF EXISTS (SELECT 1 FROM SQLLocator.ProjectDatabaseSpecifiedTable WHERE ProjectID = @ProjectID)
            DELETE o FROM @Object o WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.ProjectDatabaseSpecifiedTable t
                WHERE t.ProjectID = @ProjectID AND t.DatabaseName = @DatabaseName AND t.OwnerName = o.OwnerName AND t.TableName = o.ObjectName);

        -- The column types decide which objects can hold a match.
        SET @sql = N'SELECT c.object_id, t.name FROM ' + QUOTENAME(@DatabaseName) + N'.sys.columns c JOIN '
            + QUOTENAME(@DatabaseName) + N'.sys.types t ON t.user_type_id = c.system_type_id';
        INSERT INTO @Column (SourceObjectID, TypeName)
        EXEC sp_executesql @sql;

        INSERT INTO SQLLocator.DBObject (ProjectID, DatabaseName, OwnerName, ObjectName, ObjectType, SourceObjectID, RowsCount,
            SearchTextInd, SearchNumericRangeInd, SearchDateRangeInd)
        SELECT @ProjectID, @DatabaseName, o.OwnerName, o.ObjectName, o.ObjectType, o.SourceObjectID, o.RowsCount,
            CASE WHEN @Kind = 'T' AND EXISTS (SELECT 1 FROM @Column c JOIN SQLLocator.DataType d ON d.TypeName = c.TypeName
                WHERE c.SourceObjectID = o.SourceObjectID AND d.SearchKind = 'T') THEN 1 ELSE 0 END,
            CASE WHEN @Kind = 'N' AND EXISTS (SELECT 1 FROM @Column c JOIN SQLLocator.DataType d ON d.TypeName = c.TypeName
                WHERE c.SourceObjectID = o.SourceObjectID AND d.SearchKind = 'N') THEN 1 ELSE 0 END,
            CASE WHEN (@Kind = 'D' OR @DateFilter = 1) AND EXISTS (SELECT 1 FROM @Column c JOIN SQLLocator.DataType d ON d.TypeName = c.TypeName
                WHERE c.SourceObjectID = o.SourceObjectID AND d.SearchKind = 'D') THEN 1 ELSE 0 END
        FROM @Object o ORDER BY o.OwnerName, o.ObjectName;
    END
END
