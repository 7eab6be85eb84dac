-- SaveDataGridToDatabase: saves results as tables in the chosen database, in schema dbo: PreliminarySummary the summary's found and not-found tables/views into [FOUND_IN_TABLE/VIEW] and [NOT_FOUND_IN_TABLE/VIEW] (the project's earlier rows there replaced), SaveDataGrids the stored matching rows of each object into [<database>_<schema>_<object>] (made anew) (placeholders PROJECTID, QUERYTYPE, DATABASENAME)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
DECLARE @QueryType nvarchar(100); SET @QueryType = <<QUERYTYPE>>;
DECLARE @DatabaseName nvarchar(128); SET @DatabaseName = <<DATABASENAME>>;
DECLARE @Target nvarchar(600), @sql nvarchar(max), @DBObjectID int, @TableName nvarchar(128), @DataTable nvarchar(300);
DECLARE @ColumnOrder int, @ColumnList nvarchar(max);

IF @QueryType = N'PreliminarySummary'
BEGIN
    SET @Target = QUOTENAME(@DatabaseName) + N'.[dbo].' + QUOTENAME(N'FOUND_IN_TABLE/VIEW');
    IF OBJECT_ID(@Target) IS NULL
    BEGIN
        SET @sql = N'CREATE TABLE ' + @Target + N' (ProjectID int NOT NULL, ObjectType nvarchar(10) NOT NULL, DatabaseName nvarchar(128) NOT NULL,
    OwnerName nvarchar(128) NOT NULL, ObjectName nvarchar(128) NOT NULL, TotalRows bigint NULL, RowsFound int NULL)';
        EXEC (@sql);
    END
    SET @sql = N'DELETE FROM ' + @Target + N' WHERE ProjectID = @ProjectID;
INSERT INTO ' + @Target + N' (ProjectID, ObjectType, DatabaseName, OwnerName, ObjectName, TotalRows, RowsFound)
SELECT ProjectID, ObjectType, DatabaseName, OwnerName, ObjectName, RowsCount, FoundCount
FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 1
ORDER BY DatabaseName, OwnerName, ObjectName;';
    EXEC sp_executesql @sql, N'@ProjectID int', @ProjectID = @ProjectID;

    SET @Target = QUOTENAME(@DatabaseName) + N'.[dbo].' + QUOTENAME(N'NOT_FOUND_IN_TABLE/VIEW');
    IF OBJECT_ID(@Target) IS NULL
    BEGIN
        SET @sql = N'CREATE TABLE ' + @Target + N' (ProjectID int NOT NULL, ObjectType nvarchar(10) NOT NULL, DatabaseName nvarchar(128) NOT NULL,
    OwnerName nvarchar(128) NOT NULL, ObjectName nvarchar(128) NOT NULL, TotalRows bigint NULL)';
        EXEC (@sql);
    END
    SET @sql = N'DELETE FROM ' + @Target + N' WHERE ProjectID = @ProjectID;
INSERT INTO ' + @Target + N' (ProjectID, ObjectType, DatabaseName, OwnerName, ObjectName, TotalRows)
SELECT ProjectID, ObjectType, DatabaseName, OwnerName, ObjectName, RowsCount
FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 0
ORDER BY DatabaseName, OwnerName, ObjectName;';
    EXEC sp_executesql @sql, N'@ProjectID int', @ProjectID = @ProjectID;
END

IF @QueryType = N'SaveDataGrids'
BEGIN
    SET @DBObjectID = 0;
    WHILE 1 = 1
    BEGIN
        SELECT @DBObjectID = MIN(DBObjectID) FROM SQLLocator.DBObject
        WHERE ProjectID = @ProjectID AND FoundInd = 1 AND DataTableName IS NOT NULL AND RetrievedRowCount > 0 AND DBObjectID > @DBObjectID;
        IF @DBObjectID IS NULL BREAK;
        SELECT @TableName = LEFT(DatabaseName + N'_' + OwnerName + N'_' + ObjectName, 128),
            @DataTable = QUOTENAME(N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(10))) + N'.' + QUOTENAME(DataTableName)
        FROM SQLLocator.DBObject WHERE DBObjectID = @DBObjectID;

        -- the stored columns C<ColumnOrder> under their own names
        SET @ColumnList = N'';
        SET @ColumnOrder = 0;
        WHILE 1 = 1
        BEGIN
            SELECT @ColumnOrder = MIN(ColumnOrder) FROM SQLLocator.DBObjectColumn WHERE DBObjectID = @DBObjectID AND ColumnOrder > @ColumnOrder;
            IF @ColumnOrder IS NULL BREAK;
            SELECT @ColumnList = @ColumnList + CASE WHEN @ColumnList = N'' THEN N'' ELSE N', ' END
                + QUOTENAME(StoredColumnName) + N' AS ' + QUOTENAME(ColumnName)
            FROM SQLLocator.DBObjectColumn WHERE DBObjectID = @DBObjectID AND ColumnOrder = @ColumnOrder;
        END

        SET @Target = QUOTENAME(@DatabaseName) + N'.[dbo].' + QUOTENAME(@TableName);
        IF OBJECT_ID(@Target) IS NOT NULL
        BEGIN
            SET @sql = N'DROP TABLE ' + @Target;
            EXEC (@sql);
        END
        SET @sql = N'SELECT ' + @ColumnList + N' INTO ' + @Target + N' FROM ' + @DataTable + N' ORDER BY RowNumber';
        EXEC (@sql);
    END
END
