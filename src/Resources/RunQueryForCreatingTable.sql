-- RunQueryForCreatingTable: (re)makes [SQLLocatorProject<ID>].[Data_<DBObjectID>], the table for one object's retrieved rows: RowNumber, C1..Cn typed as the object's columns, M1..Mn cell flags (placeholders PROJECTID, DBOBJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int, @DBObjectID int;
SET @ProjectID = <<PROJECTID>>;
SET @DBObjectID = <<DBOBJECTID>>;
DECLARE @SchemaName nvarchar(128), @TableName nvarchar(128), @ColumnOrder int, @NextOrder int, @Columns nvarchar(max), @Flags nvarchar(max);
DECLARE @StoredColumnName nvarchar(128), @MatchColumnName nvarchar(128), @TypeDeclaration nvarchar(200), @sql nvarchar(max);

IF NOT EXISTS (SELECT 1 FROM SQLLocator.DBObject WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID)
    RETURN;
SET @SchemaName = N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(20));
SET @TableName = N'Data_' + CAST(@DBObjectID AS nvarchar(20));
IF SCHEMA_ID(@SchemaName) IS NULL
BEGIN
    SET @sql = N'CREATE SCHEMA ' + QUOTENAME(@SchemaName);
    EXEC (@sql);
END
IF OBJECT_ID(QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName)) IS NOT NULL
BEGIN
    SET @sql = N'DROP TABLE ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName);
    EXEC (@sql);
END

SET @Columns = N'';
SET @Flags = N'';
SET @ColumnOrder = 0;
WHILE 1 = 1
BEGIN
    SET @NextOrder = NULL;
    SELECT TOP 1 @NextOrder = ColumnOrder, @StoredColumnName = StoredColumnName, @MatchColumnName = MatchColumnName, @TypeDeclaration = TypeDeclaration
    FROM SQLLocator.DBObjectColumn WHERE DBObjectID = @DBObjectID AND ColumnOrder > @ColumnOrder ORDER BY ColumnOrder;
    IF @NextOrder IS NULL BREAK;
    SET @ColumnOrder = @NextOrder;
    SET @Columns = @Columns + N', ' + QUOTENAME(@StoredColumnName) + N' ' + @TypeDeclaration + N' NULL';
    SET @Flags = @Flags + N', ' + QUOTENAME(@MatchColumnName) + N' int NULL';
END

SET @sql = N'CREATE TABLE ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName) + N' (RowNumber int IDENTITY(1,1) NOT NULL PRIMARY KEY'
    + @Columns + @Flags + N')';
EXEC (@sql);
UPDATE SQLLocator.DBObject SET DataTableName = @TableName, RetrievedRowCount = NULL, GetDataStart = NULL, GetDataEnd = NULL
WHERE DBObjectID = @DBObjectID;
