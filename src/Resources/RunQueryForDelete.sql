-- RunQueryForDelete: the project's stored DELETE script, one line a row in order, each line with its own line break; the markers STARTMÏLËÐ/STOPMÏLËÐ become N' and ' in the script form (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
SELECT LineText FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'DELETE' ORDER BY LineNumber;
