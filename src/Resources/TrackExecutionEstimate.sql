-- TrackExecutionEstimate: stores this run's per-object seconds of one stage as the estimate for that object and search kind (placeholders PROJECTID, STAGE)
SET NOCOUNT ON;
DECLARE @ProjectID int, @Stage nvarchar(50);
SET @ProjectID = <<PROJECTID>>;
SET @Stage = <<STAGE>>;
DECLARE @Duration TABLE (DBObjectID int PRIMARY KEY, Seconds int);

INSERT INTO @Duration (DBObjectID, Seconds)
SELECT DBObjectID, CASE WHEN @Stage = N'CHECK_EXIST_DURATION' THEN DATEDIFF(second, CheckExistStart, CheckExistEnd)
        WHEN @Stage = N'GET_ROW_COUNTS_DURATION' THEN DATEDIFF(second, GetRowCountsStart, GetRowCountsEnd)
        ELSE DATEDIFF(second, GetDataStart, GetDataEnd) END
FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID;
DELETE FROM @Duration WHERE Seconds IS NULL;

DELETE e FROM SQLLocator.ExecutionEstimate e JOIN SQLLocator.DBObject o ON o.DatabaseName = e.DatabaseName AND o.OwnerName = e.OwnerName
    AND o.ObjectName = e.ObjectName AND o.SearchTextInd = e.SearchTextInd AND o.SearchNumericRangeInd = e.SearchNumericRangeInd
    AND o.SearchDateRangeInd = e.SearchDateRangeInd
JOIN @Duration d ON d.DBObjectID = o.DBObjectID
WHERE e.StageName = @Stage;

INSERT INTO SQLLocator.ExecutionEstimate (DatabaseName, OwnerName, ObjectName, SearchTextInd, SearchNumericRangeInd, SearchDateRangeInd,
    StageName, DurationSeconds, RecordedDate)
SELECT o.DatabaseName, o.OwnerName, o.ObjectName, o.SearchTextInd, o.SearchNumericRangeInd, o.SearchDateRangeInd, @Stage, d.Seconds, GETDATE()
FROM @Duration d JOIN SQLLocator.DBObject o ON o.DBObjectID = d.DBObjectID;
