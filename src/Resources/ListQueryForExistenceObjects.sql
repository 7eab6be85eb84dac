-- ListQueryForExistenceObjects: lists the project's catalogued objects with their search-kind indicators and stored stage estimates in seconds (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;

SELECT o.DBObjectID, o.ObjectType, o.DatabaseName, o.OwnerName, o.ObjectName, o.RowsCount,
    CAST(o.SearchTextInd AS nvarchar(1)) AS SearchTextInd, CAST(o.SearchNumericRangeInd AS nvarchar(1)) AS SearchNumericRangeInd,
    CAST(o.SearchDateRangeInd AS nvarchar(1)) AS SearchDateRangeInd,
    (SELECT TOP 1 e.DurationSeconds FROM SQLLocator.ExecutionEstimate e WHERE e.StageName = N'CHECK_EXIST_DURATION'
        AND e.DatabaseName = o.DatabaseName AND e.OwnerName = o.OwnerName AND e.ObjectName = o.ObjectName AND e.SearchTextInd = o.SearchTextInd
        AND e.SearchNumericRangeInd = o.SearchNumericRangeInd AND e.SearchDateRangeInd = o.SearchDateRangeInd ORDER BY e.RecordedDate DESC) AS CheckExistDuration,
    (SELECT TOP 1 e.DurationSeconds FROM SQLLocator.ExecutionEstimate e WHERE e.StageName = N'GET_ROW_COUNTS_DURATION'
        AND e.DatabaseName = o.DatabaseName AND e.OwnerName = o.OwnerName AND e.ObjectName = o.ObjectName AND e.SearchTextInd = o.SearchTextInd
        AND e.SearchNumericRangeInd = o.SearchNumericRangeInd AND e.SearchDateRangeInd = o.SearchDateRangeInd ORDER BY e.RecordedDate DESC) AS GetRowCountsDuration,
    (SELECT TOP 1 e.DurationSeconds FROM SQLLocator.ExecutionEstimate e WHERE e.StageName = N'GET_DATA_DURATION'
        AND e.DatabaseName = o.DatabaseName AND e.OwnerName = o.OwnerName AND e.ObjectName = o.ObjectName AND e.SearchTextInd = o.SearchTextInd
        AND e.SearchNumericRangeInd = o.SearchNumericRangeInd AND e.SearchDateRangeInd = o.SearchDateRangeInd ORDER BY e.RecordedDate DESC) AS GetDataDuration
FROM SQLLocator.DBObject o
WHERE o.ProjectID = @ProjectID
ORDER BY o.DBObjectID;
