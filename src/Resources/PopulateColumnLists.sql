-- PopulateColumnLists: stores every column of the project's catalogued objects in display order, marking the searched and date-filter columns and building each searched column's match test (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @Kind char(1), @TextMode nvarchar(20), @CaseInsensitive int, @DateFilter int, @Collation nvarchar(100);
DECLARE @DatabaseName nvarchar(128), @NextName nvarchar(128), @sql nvarchar(max);
DECLARE @Column TABLE (SourceObjectID int, ColumnID int, ColumnName nvarchar(128), BaseTypeName nvarchar(128), UserTypeName nvarchar(128),
    MaxLength int, TypePrecision int, TypeScale int, IsNullable int);
DECLARE @ObjectColumn TABLE (DBObjectID int, ColumnID int, ColumnName nvarchar(128), TypeName nvarchar(128), MaxLength int,
    TypePrecision int, TypeScale int, IsNullable int);

SELECT @Kind = SearchKind, @TextMode = TextMode, @CaseInsensitive = CaseInsensitive, @DateFilter = DateFilter
FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;
IF @Kind IS NULL
    RETURN;
SET @Collation = CASE WHEN @CaseInsensitive = 1 THEN N'Latin1_General_CI_AS' ELSE N'Latin1_General_CS_AS' END;

DELETE c FROM SQLLocator.DBObjectColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID WHERE o.ProjectID = @ProjectID;

SET @DatabaseName = N'';
WHILE 1 = 1
BEGIN
    SET @NextName = NULL;
    SELECT TOP 1 @NextName = DatabaseName FROM SQLLocator.DBObject
    WHERE ProjectID = @ProjectID AND DatabaseName > @DatabaseName ORDER BY DatabaseName;
    IF @NextName IS NULL BREAK;
    SET @DatabaseName = @NextName;

    DELETE FROM @Column;
    SET @sql = N'SELECT c.object_id, c.column_id, c.name, tb.name, tu.name, c.max_length, c.precision, c.scale, CASE WHEN c.is_nullable = 1 THEN 1 ELSE 0 END
    FROM ' + QUOTENAME(@DatabaseName) + N'.sys.columns c
    LEFT JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.types tb ON tb.user_type_id = c.system_type_id
    LEFT JOIN ' + QUOTENAME(@DatabaseName) + N'.sys.types tu ON tu.user_type_id = c.user_type_id';
    INSERT INTO @Column (SourceObjectID, ColumnID, ColumnName, BaseTypeName, UserTypeName, MaxLength, TypePrecision, TypeScale, IsNullable)
    EXEC sp_executesql @sql;

    INSERT INTO @ObjectColumn (DBObjectID, ColumnID, ColumnName, TypeName, MaxLength, TypePrecision, TypeScale, IsNullable)
    SELECT o.DBObjectID, c.ColumnID, c.ColumnName, COALESCE(c.BaseTypeName, c.UserTypeName), c.MaxLength, c.TypePrecision, c.TypeScale, c.IsNullable
    FROM @Column c JOIN SQLLocator.DBObject o ON o.SourceObjectID = c.SourceObjectID
    WHERE o.ProjectID = @ProjectID AND o.DatabaseName = @DatabaseName;
END

INSERT INTO SQLLocator.DBObjectColumn (DBObjectID, ColumnOrder, ColumnName, TypeName, TypeDeclaration, IsNullable, SearchKind,
    IsSearched, IsDateFilter, StoredColumnName, MatchColumnName, ColumnExpression)
SELECT c.DBObjectID, (SELECT COUNT(*) FROM @ObjectColumn c2 WHERE c2.DBObjectID = c.DBObjectID AND c2.ColumnID <= c.ColumnID),
    c.ColumnName, c.TypeName,
    CASE WHEN c.TypeName IN (N'char', N'varchar', N'binary', N'varbinary')
            THEN c.TypeName + N'(' + CASE WHEN c.MaxLength = -1 THEN N'max' ELSE CAST(c.MaxLength AS nvarchar(10)) END + N')'
        WHEN c.TypeName IN (N'nchar', N'nvarchar')
            THEN c.TypeName + N'(' + CASE WHEN c.MaxLength = -1 THEN N'max' ELSE CAST(c.MaxLength / 2 AS nvarchar(10)) END + N')'
        WHEN c.TypeName IN (N'decimal', N'numeric')
            THEN c.TypeName + N'(' + CAST(c.TypePrecision AS nvarchar(10)) + N',' + CAST(c.TypeScale AS nvarchar(10)) + N')'
        WHEN c.TypeName IN (N'datetime2', N'time', N'datetimeoffset') THEN c.TypeName + N'(' + CAST(c.TypeScale AS nvarchar(10)) + N')'
        WHEN c.TypeName = N'timestamp' THEN N'binary(8)'
        WHEN c.TypeName IN (N'geography', N'geometry', N'hierarchyid') THEN N'varbinary(max)'
        ELSE c.TypeName END,
    c.IsNullable, d.SearchKind,
    CASE WHEN d.SearchKind = @Kind THEN 1 ELSE 0 END,
    CASE WHEN @DateFilter = 1 AND d.SearchKind = 'D' THEN 1 ELSE 0 END,
    N'C', N'M',
    CASE WHEN c.TypeName = N'timestamp' THEN N'CAST(src.' + QUOTENAME(c.ColumnName) + N' AS binary(8))'
        WHEN c.TypeName IN (N'geography', N'geometry', N'hierarchyid') THEN N'CAST(src.' + QUOTENAME(c.ColumnName) + N' AS varbinary(max))'
        ELSE N'src.' + QUOTENAME(c.ColumnName) END
FROM @ObjectColumn c LEFT JOIN SQLLocator.DataType d ON d.TypeName = c.TypeName;

UPDATE c SET StoredColumnName = N'C' + CAST(c.ColumnOrder AS nvarchar(10)), MatchColumnName = N'M' + CAST(c.ColumnOrder AS nvarchar(10)),
    MatchCondition = CASE WHEN c.IsSearched = 0 THEN NULL
        WHEN c.SearchKind = 'N' THEN c.ColumnExpression + N' BETWEEN @NumberFrom AND @NumberTo'
        WHEN c.SearchKind = 'D' THEN c.ColumnExpression + N' BETWEEN @DateFrom AND @DateTo'
        WHEN @TextMode = N'AllWords' THEN N'(' + c.ColumnExpression + N' IS NOT NULL AND NOT EXISTS (SELECT 1 FROM SQLLocator.ProjectSearchWord w WHERE w.ProjectID = @ProjectID AND CHARINDEX(w.Word COLLATE '
            + @Collation + N', CAST(' + c.ColumnExpression + N' AS nvarchar(max)) COLLATE ' + @Collation + N') = 0))'
        ELSE N'EXISTS (SELECT 1 FROM SQLLocator.ProjectSearchWord w WHERE w.ProjectID = @ProjectID AND CHARINDEX(w.Word COLLATE '
            + @Collation + N', CAST(' + c.ColumnExpression + N' AS nvarchar(max)) COLLATE ' + @Collation + N') > 0)' END
FROM SQLLocator.DBObjectColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID
WHERE o.ProjectID = @ProjectID;
