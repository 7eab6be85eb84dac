-- PopulateUniqueIndexes: copies the primary-key and unique-index columns of the objects the project found into SQLLocator.DBObjectIndexColumn and marks them in DBObjectColumn (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @DatabaseName nvarchar(128), @NextName nvarchar(128), @sql nvarchar(max);
DECLARE @IndexColumn TABLE (SourceObjectID int, IndexName nvarchar(128), IsPrimaryKey int, KeyOrdinal int, ColumnName nvarchar(128));

DELETE c FROM SQLLocator.DBObjectIndexColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID WHERE o.ProjectID = @ProjectID;

SET @DatabaseName = N'';
WHILE 1 = 1
BEGIN
    SET @NextName = NULL;
    SELECT TOP 1 @NextName = DatabaseName FROM SQLLocator.DBObject
    WHERE ProjectID = @ProjectID AND FoundInd = 1 AND DatabaseName > @DatabaseName ORDER BY DatabaseName;
    IF @NextName IS NULL BREAK;
    SET @DatabaseName = @NextName;

    DELETE FROM @IndexColumn;
    SET @sql = N'SELECT i.object_id, i.name, CASE WHEN i.is_primary_key = 1 THEN 1 ELSE 0 END, ic.key_ordinal, c.name
    FROM ' + QUOTENAME(@DatabaseName) + N'.sys.indexes i
    JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.index_columns ic ON ic.object_id = i.object_id AND ic.index_id = i.index_id
    JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.columns c ON c.object_id = ic.object_id AND c.column_id = ic.column_id
    WHERE (i.is_primary_key = 1 OR i.is_unique = 1) AND ic.is_included_column = 0';
    INSERT INTO @IndexColumn (SourceObjectID, IndexName, IsPrimaryKey, KeyOrdinal, ColumnName)
    EXEC sp_executesql @sql;

    INSERT INTO SQLLocator.DBObjectIndexColumn (DBObjectID, IndexName, IsPrimaryKey, KeyOrdinal, ColumnOrder, ColumnName)
    SELECT o.DBObjectID, x.IndexName, x.IsPrimaryKey, x.KeyOrdinal, c.ColumnOrder, c.ColumnName
    FROM @IndexColumn x
    JOIN SQLLocator.DBObject o ON o.SourceObjectID = x.SourceObjectID AND o.ProjectID = @ProjectID AND o.DatabaseName = @DatabaseName AND o.FoundInd = 1
    JOIN SQLLocator.DBObjectColumn c ON c.DBObjectID = o.DBObjectID AND c.ColumnName = x.ColumnName;
END

UPDATE c SET IsUniqueKey = CASE WHEN EXISTS (SELECT 1 FROM SQLLocator.DBObjectIndexColumn x
        WHERE x.DBObjectID = c.DBObjectID AND x.ColumnOrder = c.ColumnOrder) THEN 1 ELSE 0 END
FROM SQLLocator.DBObjectColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID
WHERE o.ProjectID = @ProjectID;
