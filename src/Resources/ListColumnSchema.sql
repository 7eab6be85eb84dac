-- ListColumnSchema: one result set per object with stored rows: its DBObjectID, then each data column's definition in display order, e.g. "int NOT NULL PK" (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @DBObjectID int, @NextID int, @ColumnOrder int, @NextOrder int, @ColumnName nvarchar(128), @Columns nvarchar(max), @sql nvarchar(max);

SET @DBObjectID = 0;
WHILE 1 = 1
BEGIN
    SET @NextID = NULL;
    SELECT TOP 1 @NextID = DBObjectID FROM SQLLocator.DBObject
    WHERE ProjectID = @ProjectID AND DBObjectID > @DBObjectID AND RetrievedRowCount > 0 ORDER BY DBObjectID;
    IF @NextID IS NULL BREAK;
    SET @DBObjectID = @NextID;

    SET @Columns = N'';
    SET @ColumnOrder = 0;
    WHILE 1 = 1
    BEGIN
        SET @NextOrder = NULL;
        SELECT TOP 1 @NextOrder = ColumnOrder, @ColumnName = ColumnName FROM SQLLocator.DBObjectColumn
        WHERE DBObjectID = @DBObjectID AND ColumnOrder > @ColumnOrder ORDER BY ColumnOrder;
        IF @NextOrder IS NULL BREAK;
        SET @ColumnOrder = @NextOrder;
        SET @Columns = @Columns + N', (SELECT c.TypeDeclaration + CASE WHEN c.IsNullable = 1 THEN N'' NULL'' ELSE N'' NOT NULL'' END'
            + N' + CASE WHEN EXISTS (SELECT 1 FROM SQLLocator.DBObjectIndexColumn x WHERE x.DBObjectID = c.DBObjectID AND x.ColumnOrder = c.ColumnOrder AND x.IsPrimaryKey = 1) THEN N'' PK'''
            + N' WHEN EXISTS (SELECT 1 FROM SQLLocator.DBObjectIndexColumn x WHERE x.DBObjectID = c.DBObjectID AND x.ColumnOrder = c.ColumnOrder) THEN N'' UNIQUE'' ELSE N'''' END'
            + N' FROM SQLLocator.DBObjectColumn c WHERE c.DBObjectID = @DBObjectID AND c.ColumnOrder = ' + CAST(@ColumnOrder AS nvarchar(10)) + N') AS '
            + QUOTENAME(@ColumnName);
    END
    SET @sql = N'SELECT @DBObjectID AS DBObjectID' + @Columns;
    EXEC sp_executesql @sql, N'@DBObjectID int', @DBObjectID = @DBObjectID;
END
