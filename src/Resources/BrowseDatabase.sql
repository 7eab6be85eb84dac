-- BrowseDatabase: a summary row, then per table/view a description, a header (column types) and its first rows (placeholders DATABASENAME, OBJECTIDLIST, OBJECTTYPE, TOPROWS, ORDERBY, ASCENDING)
SET NOCOUNT ON;
DECLARE @DatabaseName nvarchar(128); SET @DatabaseName = <<DATABASENAME>>;
DECLARE @ObjectIDList nvarchar(max); SET @ObjectIDList = <<OBJECTIDLIST>>;
DECLARE @ObjectType nvarchar(10); SET @ObjectType = <<OBJECTTYPE>>;
DECLARE @TopRows int; SET @TopRows = <<TOPROWS>>;
DECLARE @OrderBy nvarchar(20); SET @OrderBy = <<ORDERBY>>;
DECLARE @Ascending nvarchar(10); SET @Ascending = <<ASCENDING>>;

DECLARE @AllObjects int, @Pos int, @Seq int, @ColumnID int, @ObjectCount int;
DECLARE @ObjectID int, @SchemaName nvarchar(128), @ObjectName nvarchar(128), @Type char(1), @TotalRows bigint;
DECLARE @sql nvarchar(max), @Header nvarchar(max), @db nvarchar(300);

-- the object ids chosen as a subset ("101,205"); empty means all
CREATE TABLE #BrowseID (ObjectID int);
SET @ObjectIDList = LTRIM(RTRIM(ISNULL(@ObjectIDList, N'')));
SET @AllObjects = CASE WHEN @ObjectIDList = N'' THEN 1 ELSE 0 END;
WHILE LEN(@ObjectIDList) > 0
BEGIN
    SET @Pos = CHARINDEX(N',', @ObjectIDList);
    IF @Pos = 0 SET @Pos = LEN(@ObjectIDList) + 1;
    IF LTRIM(RTRIM(LEFT(@ObjectIDList, @Pos - 1))) <> N''
        INSERT INTO #BrowseID (ObjectID) SELECT CAST(LTRIM(RTRIM(LEFT(@ObjectIDList, @Pos - 1))) AS int);
    SET @ObjectIDList = SUBSTRING(@ObjectIDList, @Pos + 1, 2147483647);
END

-- the tables and views to show, with their row counts (-1: a view's count is unknown)
CREATE TABLE #BrowseObject (ObjectID int, SchemaName nvarchar(128), ObjectName nvarchar(128), ObjectType char(1), TotalRows bigint);
SET @db = QUOTENAME(@DatabaseName);
SET @sql = N'INSERT INTO #BrowseObject (ObjectID, SchemaName, ObjectName, ObjectType, TotalRows)
SELECT o.object_id, s.name, o.name, CASE WHEN o.type = ''U'' THEN ''U'' ELSE ''V'' END,
    CASE WHEN o.type = ''U'' THEN ISNULL((SELECT SUM(p.rows) FROM ' + @db + N'.sys.partitions p WHERE p.object_id = o.object_id AND p.index_id IN (0, 1)), 0) ELSE -1 END
FROM ' + @db + N'.sys.objects o
JOIN ' + @db + N'.sys.schemas s ON s.schema_id = o.schema_id
WHERE o.is_ms_shipped = 0
    AND ((o.type = ''U'' AND @ObjectType IN (N''BOTH'', N''TABLE'')) OR (o.type = ''V'' AND @ObjectType IN (N''BOTH'', N''VIEW'')))
    AND (@AllObjects = 1 OR o.object_id IN (SELECT ObjectID FROM #BrowseID))';
EXEC sp_executesql @sql, N'@ObjectType nvarchar(10), @AllObjects int', @ObjectType = @ObjectType, @AllObjects = @AllObjects;

SELECT ObjectID, SchemaName, ObjectName, ObjectType, TotalRows,
    ROW_NUMBER() OVER (ORDER BY
        CASE WHEN @OrderBy = N'ROWCOUNT' AND @Ascending = N'TRUE' THEN TotalRows END ASC,
        CASE WHEN @OrderBy = N'ROWCOUNT' AND @Ascending <> N'TRUE' THEN TotalRows END DESC,
        CASE WHEN @Ascending = N'TRUE' THEN SchemaName + N'.' + ObjectName END ASC,
        CASE WHEN @Ascending <> N'TRUE' THEN SchemaName + N'.' + ObjectName END DESC) AS Seq
INTO #BrowseOrder
FROM #BrowseObject;

-- the columns of those objects, with a type description for the header row
CREATE TABLE #BrowseColumn (ObjectID int, ColumnID int, ColumnName nvarchar(128), TypeDesc nvarchar(200));
SET @sql = N'INSERT INTO #BrowseColumn (ObjectID, ColumnID, ColumnName, TypeDesc)
SELECT c.object_id, c.column_id, c.name,
    t.name + CASE
        WHEN t.name IN (N''varchar'', N''char'', N''varbinary'', N''binary'') THEN N''('' + CASE WHEN c.max_length = -1 THEN N''max'' ELSE CAST(c.max_length AS nvarchar(10)) END + N'')''
        WHEN t.name IN (N''nvarchar'', N''nchar'') THEN N''('' + CASE WHEN c.max_length = -1 THEN N''max'' ELSE CAST(c.max_length / 2 AS nvarchar(10)) END + N'')''
        WHEN t.name IN (N''decimal'', N''numeric'') THEN N''('' + CAST(c.precision AS nvarchar(10)) + N'','' + CAST(c.scale AS nvarchar(10)) + N'')''
        ELSE N'''' END
    + CASE WHEN c.is_nullable = 1 THEN N'' NULL'' ELSE N'' NOT NULL'' END
FROM ' + @db + N'.sys.columns c
JOIN ' + @db + N'.sys.types t ON t.user_type_id = c.user_type_id
WHERE c.object_id IN (SELECT ObjectID FROM #BrowseOrder)';
EXEC sp_executesql @sql;

-- RS1: the number of objects (progress bar) and the largest column count (grid columns)
SELECT @ObjectCount = COUNT(*) FROM #BrowseOrder;
SELECT @ObjectCount AS ObjectCount,
    ISNULL((SELECT MAX(x.ColumnCount) FROM (SELECT COUNT(*) AS ColumnCount FROM #BrowseColumn GROUP BY ObjectID) x), 0) AS MaxColumnCount;

SET @Seq = 0;
WHILE 1 = 1
BEGIN
    SET @ObjectID = NULL;
    SELECT TOP 1 @Seq = Seq, @ObjectID = ObjectID, @SchemaName = SchemaName, @ObjectName = ObjectName,
        @Type = ObjectType, @TotalRows = TotalRows
    FROM #BrowseOrder WHERE Seq > @Seq ORDER BY Seq;
    IF @ObjectID IS NULL BREAK;

    -- RS-a: the description
    SELECT @DatabaseName AS DatabaseName, @SchemaName + N'.' + @ObjectName AS ObjectName,
        CAST(@TotalRows AS nvarchar(20)) AS TotalRows, @Type AS ObjectType;

    -- RS-b: one row of column types under the column names; RS-c: the first rows
    SET @Header = N'';
    SET @ColumnID = 0;
    WHILE 1 = 1
    BEGIN
        SELECT @ColumnID = MIN(ColumnID) FROM #BrowseColumn WHERE ObjectID = @ObjectID AND ColumnID > @ColumnID;
        IF @ColumnID IS NULL BREAK;
        SELECT @Header = @Header + CASE WHEN @Header = N'' THEN N'' ELSE N', ' END
            + N'(SELECT TypeDesc FROM #BrowseColumn WHERE ObjectID = @ObjectID AND ColumnID = ' + CAST(@ColumnID AS nvarchar(10)) + N') AS ' + QUOTENAME(ColumnName)
        FROM #BrowseColumn WHERE ObjectID = @ObjectID AND ColumnID = @ColumnID;
    END

    BEGIN TRY
        -- the rows are read into a work table first, so an object that fails sends no partial set
        SET @sql = N'SELECT TOP (@TopRows) * INTO #BrowseData FROM ' + @db + N'.' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@ObjectName) + N';
SELECT ' + @Header + N';
SELECT * FROM #BrowseData;
DROP TABLE #BrowseData;';
        EXEC sp_executesql @sql, N'@TopRows int, @ObjectID int', @TopRows = @TopRows, @ObjectID = @ObjectID;
    END TRY
    BEGIN CATCH
        -- an object that fails still gives its header and (empty) data sets
        SELECT ERROR_MESSAGE() AS [Error];
        SELECT CAST(NULL AS nvarchar(4000)) AS [Error] WHERE 1 = 0;
    END CATCH
END

DROP TABLE #BrowseColumn;
DROP TABLE #BrowseOrder;
DROP TABLE #BrowseObject;
DROP TABLE #BrowseID;
