-- RunQueryForCount: RERUN 1 counts one found object's matching rows, records the count and timing and returns it; RERUN 0 returns the stored counts of the project's found objects (placeholders PROJECTID, DBOBJECTID, RERUN)
SET NOCOUNT ON;
DECLARE @ProjectID int, @DBObjectID int, @Rerun int;
SET @ProjectID = <<PROJECTID>>;
SET @DBObjectID = <<DBOBJECTID>>;
SET @Rerun = <<RERUN>>;
DECLARE @sql nvarchar(max), @NumberFrom decimal(38,10), @NumberTo decimal(38,10), @DateFrom datetime, @DateTo datetime;
DECLARE @FilterFrom datetime, @FilterTo datetime;

IF @Rerun = 1
BEGIN
    SELECT @NumberFrom = NumberFrom, @NumberTo = NumberTo, @DateFrom = DateFrom, @DateTo = DateTo,
        @FilterFrom = DateFilterFrom, @FilterTo = DateFilterTo
    FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;
    SELECT @sql = CountQuery FROM SQLLocator.DBObject WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
    UPDATE SQLLocator.DBObject SET FoundCount = NULL, GetRowCountsStart = GETDATE(), GetRowCountsEnd = NULL
    WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
    IF @sql IS NOT NULL
        EXEC sp_executesql @sql, N'@DBObjectID int, @ProjectID int, @NumberFrom decimal(38,10), @NumberTo decimal(38,10), @DateFrom datetime, @DateTo datetime, @FilterFrom datetime, @FilterTo datetime',
            @DBObjectID = @DBObjectID, @ProjectID = @ProjectID, @NumberFrom = @NumberFrom, @NumberTo = @NumberTo,
            @DateFrom = @DateFrom, @DateTo = @DateTo, @FilterFrom = @FilterFrom, @FilterTo = @FilterTo;
    UPDATE SQLLocator.DBObject SET GetRowCountsEnd = GETDATE() WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
    SELECT FoundCount FROM SQLLocator.DBObject WHERE DBObjectID = @DBObjectID AND ProjectID = @ProjectID;
END
ELSE
    SELECT DBObjectID, FoundCount FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID AND FoundInd = 1 ORDER BY DBObjectID;
