-- PopulateCaseColumnLists: builds, for every column of the objects the project found, the expression that flags a matching cell 1 or 0 (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;

UPDATE c SET MatchExpression = CASE WHEN c.IsSearched = 1 AND c.MatchCondition IS NOT NULL
        THEN N'CASE WHEN ' + c.MatchCondition + N' THEN 1 ELSE 0 END' ELSE N'0' END
FROM SQLLocator.DBObjectColumn c JOIN SQLLocator.DBObject o ON o.DBObjectID = c.DBObjectID
WHERE o.ProjectID = @ProjectID AND o.FoundInd = 1;
