-- ProjectDatabaseSpecifiedTableMaint: lists or removes the tables and views chosen for a project (placeholders QUERYTYPE, PROJECTID)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;

-- SelectedTableList: database, object id, 'Table'/'View', schema, name. Chosen objects of databases the project
-- no longer searches are dropped first.
IF @QueryType = N'SelectedTableList'
BEGIN
    DELETE t FROM SQLLocator.ProjectDatabaseSpecifiedTable t
    WHERE t.ProjectID = @ProjectID
        AND NOT EXISTS (SELECT 1 FROM SQLLocator.ProjectDatabase d WHERE d.ProjectID = t.ProjectID AND d.DatabaseName = t.DatabaseName);
    SELECT DatabaseName, ObjectID, ObjectType, OwnerName, TableName
    FROM SQLLocator.ProjectDatabaseSpecifiedTable
    WHERE ProjectID = @ProjectID
    ORDER BY DatabaseName, OwnerName, TableName;
END

IF @QueryType = N'DeleteByProjectID'
    DELETE FROM SQLLocator.ProjectDatabaseSpecifiedTable WHERE ProjectID = @ProjectID;
