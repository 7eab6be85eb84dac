-- BuildQueryForCount: builds, for each object the project found, the query that records how many rows meet its condition (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;

UPDATE SQLLocator.DBObject SET FoundCount = NULL, GetRowCountsStart = NULL, GetRowCountsEnd = NULL,
    CountQuery = CASE WHEN WhereClause IS NULL
        THEN N'UPDATE SQLLocator.DBObject SET FoundCount = 0 WHERE DBObjectID = @DBObjectID'
        ELSE N'UPDATE SQLLocator.DBObject SET FoundCount = (SELECT COUNT(*) FROM ' + QUOTENAME(DatabaseName) + N'.' + QUOTENAME(OwnerName)
            + N'.' + QUOTENAME(ObjectName) + N' AS src WHERE ' + WhereClause + N') WHERE DBObjectID = @DBObjectID' END
WHERE ProjectID = @ProjectID AND FoundInd = 1;
