-- BuildQueryForExistence: builds each catalogued object's row condition (search and date filter) and the query that records whether any row meets it (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @DateFilter int, @DBObjectID int, @NextID int, @ColumnOrder int, @Condition nvarchar(max), @Expression nvarchar(400);
DECLARE @IsSearched int, @IsDateFilter int;
DECLARE @Clause TABLE (DBObjectID int PRIMARY KEY, SearchPart nvarchar(max), FilterPart nvarchar(max));

SELECT @DateFilter = DateFilter FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;
INSERT INTO @Clause (DBObjectID) SELECT DBObjectID FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID;

SET @DBObjectID = 0;
SET @ColumnOrder = 0;
WHILE 1 = 1
BEGIN
    SET @NextID = NULL;
    SELECT TOP 1 @NextID = c.DBObjectID, @ColumnOrder = c.ColumnOrder, @Condition = c.MatchCondition, @Expression = c.ColumnExpression,
        @IsSearched = c.IsSearched, @IsDateFilter = c.IsDateFilter
    FROM SQLLocator.DBObjectColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID
    WHERE o.ProjectID = @ProjectID AND (c.IsSearched = 1 OR c.IsDateFilter = 1)
        AND (c.DBObjectID > @DBObjectID OR (c.DBObjectID = @DBObjectID AND c.ColumnOrder > @ColumnOrder))
    ORDER BY c.DBObjectID, c.ColumnOrder;
    IF @NextID IS NULL BREAK;
    SET @DBObjectID = @NextID;
    IF @IsSearched = 1 AND @Condition IS NOT NULL
        UPDATE @Clause SET SearchPart = CASE WHEN SearchPart IS NULL THEN @Condition ELSE SearchPart + N' OR ' + @Condition END
        WHERE DBObjectID = @DBObjectID;
    IF @IsDateFilter = 1
        UPDATE @Clause SET FilterPart = CASE WHEN FilterPart IS NULL THEN N'' ELSE FilterPart + N' OR ' END
            + @Expression + N' BETWEEN @FilterFrom AND @FilterTo'
        WHERE DBObjectID = @DBObjectID;
END

-- No searched column, or no date column under the date filter: the object cannot match.
UPDATE o SET WhereClause = CASE WHEN q.SearchPart IS NULL OR (@DateFilter = 1 AND q.FilterPart IS NULL) THEN NULL
        ELSE N'(' + q.SearchPart + N')' + CASE WHEN @DateFilter = 1 THEN N' AND (' + q.FilterPart + N')' ELSE N'' END END,
    FoundInd = NULL, FoundCount = NULL, CheckExistStart = NULL, CheckExistEnd = NULL
FROM SQLLocator.DBObject o JOIN @Clause q ON q.DBObjectID = o.DBObjectID;

UPDATE SQLLocator.DBObject SET ExistenceQuery = CASE WHEN WhereClause IS NULL
        THEN N'UPDATE SQLLocator.DBObject SET FoundInd = 0 WHERE DBObjectID = @DBObjectID'
        ELSE N'UPDATE SQLLocator.DBObject SET FoundInd = CASE WHEN EXISTS (SELECT 1 FROM ' + QUOTENAME(DatabaseName) + N'.' + QUOTENAME(OwnerName)
            + N'.' + QUOTENAME(ObjectName) + N' AS src WHERE ' + WhereClause + N') THEN 1 ELSE 0 END WHERE DBObjectID = @DBObjectID' END
WHERE ProjectID = @ProjectID;
