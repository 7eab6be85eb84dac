-- CheckArchival: what a saved search has stored, as six counts: objects checked, objects not checked, found objects without a row count, found objects with stored rows (0 when any has), UPDATE script lines, DELETE script lines (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
SELECT
    (SELECT COUNT(*) FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd IS NOT NULL) AS ExistenceChecked,
    (SELECT COUNT(*) FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd IS NULL) AS ExistencePending,
    (SELECT COUNT(*) FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 1 AND FoundCount IS NULL) AS RowCountsPending,
    CASE WHEN EXISTS (SELECT 1 FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 1 AND RetrievedRowCount IS NOT NULL) THEN 0
        ELSE (SELECT COUNT(*) FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 1) END AS DataPending,
    (SELECT COUNT(*) FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'UPDATE') AS UpdateScriptLines,
    (SELECT COUNT(*) FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'DELETE') AS DeleteScriptLines;
