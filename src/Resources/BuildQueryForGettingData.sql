-- BuildQueryForGettingData: builds, for each object the project found, the query that stores its first TOP matching rows with their cell flags in [SQLLocatorProject<ID>].[Data_<DBObjectID>]; drops the rows stored before (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @SchemaName nvarchar(128), @TableName nvarchar(128), @DBObjectID int, @NextID int, @ColumnOrder int, @sql nvarchar(max);
DECLARE @StoredColumnName nvarchar(128), @MatchColumnName nvarchar(128), @Expression nvarchar(400), @MatchExpression nvarchar(max);
DECLARE @Query TABLE (DBObjectID int PRIMARY KEY, Targets nvarchar(max), Selects nvarchar(max), Flags nvarchar(max), MatchTargets nvarchar(max));

SET @SchemaName = N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(20));
SET @DBObjectID = 0;
WHILE 1 = 1
BEGIN
    SET @TableName = NULL;
    SELECT TOP 1 @DBObjectID = DBObjectID, @TableName = DataTableName FROM SQLLocator.DBObject
    WHERE ProjectID = @ProjectID AND DBObjectID > @DBObjectID AND DataTableName IS NOT NULL ORDER BY DBObjectID;
    IF @TableName IS NULL BREAK;
    IF OBJECT_ID(QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName)) IS NOT NULL
    BEGIN
        SET @sql = N'DROP TABLE ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName);
        EXEC (@sql);
    END
END
UPDATE SQLLocator.DBObject SET DataTableName = NULL, RetrievedRowCount = NULL, GetDataStart = NULL, GetDataEnd = NULL, DataQuery = NULL
WHERE ProjectID = @ProjectID;

INSERT INTO @Query (DBObjectID) SELECT DBObjectID FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 1 AND WhereClause IS NOT NULL;
SET @DBObjectID = 0;
SET @ColumnOrder = 0;
WHILE 1 = 1
BEGIN
    SET @NextID = NULL;
    SELECT TOP 1 @NextID = c.DBObjectID, @ColumnOrder = c.ColumnOrder, @StoredColumnName = c.StoredColumnName, @MatchColumnName = c.MatchColumnName,
        @Expression = c.ColumnExpression, @MatchExpression = ISNULL(c.MatchExpression, N'0')
    FROM SQLLocator.DBObjectColumn c JOIN @Query q ON q.DBObjectID = c.DBObjectID
    WHERE c.DBObjectID > @DBObjectID OR (c.DBObjectID = @DBObjectID AND c.ColumnOrder > @ColumnOrder)
    ORDER BY c.DBObjectID, c.ColumnOrder;
    IF @NextID IS NULL BREAK;
    SET @DBObjectID = @NextID;
    UPDATE @Query SET Targets = ISNULL(Targets + N', ', N'') + QUOTENAME(@StoredColumnName),
        MatchTargets = ISNULL(MatchTargets + N', ', N'') + QUOTENAME(@MatchColumnName),
        Selects = ISNULL(Selects + N', ', N'') + @Expression,
        Flags = ISNULL(Flags + N', ', N'') + @MatchExpression
    WHERE DBObjectID = @DBObjectID;
END

UPDATE o SET DataQuery = N'INSERT INTO ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(N'Data_' + CAST(o.DBObjectID AS nvarchar(20)))
        + N' (' + q.Targets + N', ' + q.MatchTargets + N') SELECT TOP (@Top) ' + q.Selects + N', ' + q.Flags
        + N' FROM ' + QUOTENAME(o.DatabaseName) + N'.' + QUOTENAME(o.OwnerName) + N'.' + QUOTENAME(o.ObjectName) + N' AS src WHERE ' + o.WhereClause
        + N'; UPDATE SQLLocator.DBObject SET RetrievedRowCount = @@ROWCOUNT WHERE DBObjectID = @DBObjectID'
FROM SQLLocator.DBObject o JOIN @Query q ON q.DBObjectID = o.DBObjectID
WHERE q.Targets IS NOT NULL;
