-- RunQueryForGettingData: RERUN 1 stores one found object's first TOP (or SMALLERTOP) matching rows with their cell flags and records the timing; both modes return the stored rows: RowNumber, the data columns, a placeholder flag, one 1/0 flag per data column (placeholders PROJECTID, DBOBJECTID, RERUN, SMALLERTOP)
SET NOCOUNT ON;
DECLARE @ProjectID int, @DBObjectID int, @Rerun int, @SmallerTop varchar(20);
SET @ProjectID = <<PROJECTID>>;
SET @DBObjectID = <<DBOBJECTID>>;
SET @Rerun = <<RERUN>>;
SET @SmallerTop = <<SMALLERTOP>>;
DECLARE @sql nvarchar(max), @NumberFrom decimal(38,10), @NumberTo decimal(38,10), @DateFrom datetime, @DateTo datetime;
DECLARE @FilterFrom datetime, @FilterTo datetime, @Top int, @TopText nvarchar(4000), @SchemaName nvarchar(128), @TableName nvarchar(128);
DECLARE @ColumnOrder int, @NextOrder int, @Columns nvarchar(max), @Flags nvarchar(max);
DECLARE @ColumnName nvarchar(128), @StoredColumnName nvarchar(128), @MatchColumnName nvarchar(128);

SET @SchemaName = N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(20));
IF @Rerun = 1
BEGIN
    SELECT TOP 1 @TopText = SettingValue1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'TOP';
    SET @Top = CASE WHEN ISNULL(@SmallerTop, '') <> '' THEN CAST(@SmallerTop AS int)
        WHEN @TopText IS NOT NULL THEN CAST(@TopText AS int) ELSE 100 END;
    SELECT @NumberFrom = NumberFrom, @NumberTo = NumberTo, @DateFrom = DateFrom, @DateTo = DateTo,
        @FilterFrom = DateFilterFrom, @FilterTo = DateFilterTo
    FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;
    SELECT @sql = DataQuery FROM SQLLocator.DBObject WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID AND DataTableName IS NOT NULL;
    UPDATE SQLLocator.DBObject SET RetrievedRowCount = NULL, GetDataStart = GETDATE(), GetDataEnd = NULL
    WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
    IF @sql IS NOT NULL
        EXEC sp_executesql @sql, N'@DBObjectID int, @ProjectID int, @NumberFrom decimal(38,10), @NumberTo decimal(38,10), @DateFrom datetime, @DateTo datetime, @FilterFrom datetime, @FilterTo datetime, @Top int',
            @DBObjectID = @DBObjectID, @ProjectID = @ProjectID, @NumberFrom = @NumberFrom, @NumberTo = @NumberTo,
            @DateFrom = @DateFrom, @DateTo = @DateTo, @FilterFrom = @FilterFrom, @FilterTo = @FilterTo, @Top = @Top;
    UPDATE SQLLocator.DBObject SET GetDataEnd = GETDATE() WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
END

SELECT @TableName = DataTableName FROM SQLLocator.DBObject WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
IF @TableName IS NULL OR OBJECT_ID(QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName)) IS NULL
    RETURN;

SET @Columns = N'';
SET @Flags = N'';
SET @ColumnOrder = 0;
WHILE 1 = 1
BEGIN
    SET @NextOrder = NULL;
    SELECT TOP 1 @NextOrder = ColumnOrder, @ColumnName = ColumnName, @StoredColumnName = StoredColumnName, @MatchColumnName = MatchColumnName
    FROM SQLLocator.DBObjectColumn WHERE DBObjectID = @DBObjectID AND ColumnOrder > @ColumnOrder ORDER BY ColumnOrder;
    IF @NextOrder IS NULL BREAK;
    SET @ColumnOrder = @NextOrder;
    SET @Columns = @Columns + N', ' + QUOTENAME(@StoredColumnName) + N' AS ' + QUOTENAME(@ColumnName);
    SET @Flags = @Flags + N', ' + QUOTENAME(@MatchColumnName);
END
SET @sql = N'SELECT RowNumber' + @Columns + N', 0 AS MatchFlags' + @Flags + N' FROM ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName)
    + N' ORDER BY RowNumber';
EXEC (@sql);
