-- ProjectDatabaseMaint: lists, replaces and adds the databases a project searches (placeholders QUERYTYPE, PROJECTID, DATABASENAME)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;

-- SelectedDatabaseList: the database names with a system database indicator ('1'/'0').
IF @QueryType = N'SelectedDatabaseList'
    SELECT DatabaseName,
        CASE WHEN DatabaseName IN (N'master', N'model', N'msdb', N'tempdb') THEN N'1' ELSE N'0' END AS SystemDatabaseInd
    FROM SQLLocator.ProjectDatabase
    WHERE ProjectID = @ProjectID
    ORDER BY DatabaseName;

IF @QueryType = N'DeleteByProjectID'
    DELETE FROM SQLLocator.ProjectDatabase WHERE ProjectID = @ProjectID;

IF @QueryType = N'SetProjectDatabase'
    IF NOT EXISTS (SELECT 1 FROM SQLLocator.ProjectDatabase WHERE ProjectID = @ProjectID AND DatabaseName = @DatabaseName)
        INSERT INTO SQLLocator.ProjectDatabase (ProjectID, DatabaseName) VALUES (@ProjectID, @DatabaseName);
