-- PopulatePKWhereColumnList: per found object with stored rows, the expression that writes a stored row's key condition from its primary key or unique index; objects without one get NULL and are left out (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
DECLARE @DBObjectID int, @KeyIndexName nvarchar(128), @KeyOrdinal int, @ColumnOrder int, @ColumnName nvarchar(128), @TypeName nvarchar(128);
DECLARE @Col nvarchar(20), @Value nvarchar(400), @Where nvarchar(max);

DELETE FROM SQLLocator.ScriptObject WHERE ProjectID = @ProjectID;

-- the primary key, else the unique index with the smallest name
INSERT INTO SQLLocator.ScriptObject (DBObjectID, ProjectID, KeyIndexName)
SELECT o.DBObjectID, o.ProjectID,
    (SELECT TOP 1 i.IndexName FROM SQLLocator.DBObjectIndexColumn i WHERE i.DBObjectID = o.DBObjectID ORDER BY i.IsPrimaryKey DESC, i.IndexName)
FROM SQLLocator.DBObject o
WHERE o.ProjectID = @ProjectID AND o.FoundInd = 1 AND o.DataTableName IS NOT NULL AND o.RetrievedRowCount > 0;

-- a key with a column whose values can't be written as a literal here (binary, xml, sql_variant ...) is not used
UPDATE s SET KeyIndexName = NULL
FROM SQLLocator.ScriptObject s
WHERE s.ProjectID = @ProjectID AND EXISTS (SELECT 1 FROM SQLLocator.DBObjectIndexColumn i
    JOIN SQLLocator.DBObjectColumn c ON c.DBObjectID = i.DBObjectID AND c.ColumnOrder = i.ColumnOrder
    WHERE i.DBObjectID = s.DBObjectID AND i.IndexName = s.KeyIndexName
        AND c.TypeName NOT IN (N'tinyint', N'smallint', N'int', N'bigint', N'decimal', N'numeric', N'float', N'real', N'money',
            N'smallmoney', N'bit', N'datetime', N'smalldatetime', N'date', N'time', N'datetime2', N'datetimeoffset',
            N'char', N'varchar', N'nchar', N'nvarchar', N'text', N'ntext', N'sysname', N'uniqueidentifier'));

-- e.g. CASE WHEN C1 IS NULL THEN N'[ID] IS NULL' ELSE N'[ID] = ' + CAST(C1 AS nvarchar(60)) END + N' AND ' + ...
-- over the stored-rows table (C<ColumnOrder>); text and dates come between @Start and @Stop, the markers the script form
-- turns into N' and ', with their quotes doubled
SET @DBObjectID = 0;
WHILE 1 = 1
BEGIN
    SELECT @DBObjectID = MIN(DBObjectID) FROM SQLLocator.ScriptObject
    WHERE ProjectID = @ProjectID AND KeyIndexName IS NOT NULL AND DBObjectID > @DBObjectID;
    IF @DBObjectID IS NULL BREAK;
    SELECT @KeyIndexName = KeyIndexName FROM SQLLocator.ScriptObject WHERE DBObjectID = @DBObjectID;

    SET @Where = N'';
    SET @KeyOrdinal = 0;
    WHILE 1 = 1
    BEGIN
        SELECT @KeyOrdinal = MIN(KeyOrdinal) FROM SQLLocator.DBObjectIndexColumn
        WHERE DBObjectID = @DBObjectID AND IndexName = @KeyIndexName AND KeyOrdinal > @KeyOrdinal;
        IF @KeyOrdinal IS NULL BREAK;
        SELECT @ColumnOrder = i.ColumnOrder, @ColumnName = c.ColumnName, @TypeName = c.TypeName
        FROM SQLLocator.DBObjectIndexColumn i
        JOIN SQLLocator.DBObjectColumn c ON c.DBObjectID = i.DBObjectID AND c.ColumnOrder = i.ColumnOrder
        WHERE i.DBObjectID = @DBObjectID AND i.IndexName = @KeyIndexName AND i.KeyOrdinal = @KeyOrdinal;

        SET @Col = N'C' + CAST(@ColumnOrder AS nvarchar(10));
        IF @TypeName IN (N'tinyint', N'smallint', N'int', N'bigint', N'decimal', N'numeric', N'float', N'real', N'money', N'smallmoney', N'bit')
            SET @Value = N'CAST(' + @Col + N' AS nvarchar(60))';
        ELSE IF @TypeName IN (N'datetime', N'smalldatetime', N'date', N'time', N'datetime2', N'datetimeoffset')
            SET @Value = N'@Start + CONVERT(nvarchar(40), ' + @Col + N', 126) + @Stop';
        ELSE
            SET @Value = N'@Start + REPLACE(CAST(' + @Col + N' AS nvarchar(max)), NCHAR(39), NCHAR(39) + NCHAR(39)) + @Stop';

        SET @Where = @Where + CASE WHEN @Where = N'' THEN N'' ELSE N' + N'' AND '' + ' END
            + N'CASE WHEN ' + @Col + N' IS NULL THEN N''' + REPLACE(QUOTENAME(@ColumnName) + N' IS NULL', N'''', N'''''')
            + N''' ELSE N''' + REPLACE(QUOTENAME(@ColumnName) + N' = ', N'''', N'''''') + N''' + ' + @Value + N' END';
    END

    UPDATE SQLLocator.ScriptObject SET WhereExpression = CASE WHEN @Where = N'' THEN NULL ELSE @Where END WHERE DBObjectID = @DBObjectID;
END
