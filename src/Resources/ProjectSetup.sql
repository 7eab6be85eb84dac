-- ProjectSetup: adds, names, describes, lists, shares and deletes the searches (projects) of the repository (placeholders QUERYTYPE, PROJECTID, PROJECTNAME, PROJECTSHARINGLIST)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @ProjectName nvarchar(255);
SET @ProjectName = <<PROJECTNAME>>;
DECLARE @ProjectSharingList nvarchar(4000);
SET @ProjectSharingList = <<PROJECTSHARINGLIST>>;

-- Add: a new project with the repository's default settings; returns its ID.
IF @QueryType = N'Add'
BEGIN
    INSERT INTO SQLLocator.Project (ProjectName) VALUES (ISNULL(@ProjectName, N''));
    SET @ProjectID = CAST(SCOPE_IDENTITY() AS int);
    INSERT INTO SQLLocator.ProjectConfiguration (ProjectID, SettingName, SettingValue1)
    SELECT @ProjectID, CASE s.SettingName WHEN N'IncludeTables' THEN N'SearchThroughTables'
        WHEN N'IncludeViews' THEN N'SearchThroughViews' ELSE s.SettingName END, s.SettingValue
    FROM SQLLocator.RepositorySetting s
    WHERE s.SettingName IN (N'IncludeTables', N'IncludeViews', N'InsensitiveCaseSearch');
    INSERT INTO SQLLocator.ProjectConfiguration (ProjectID, SettingName, SettingValue1) VALUES (@ProjectID, N'TOP', N'100');
    SELECT @ProjectID AS ProjectID;
END

IF @QueryType = N'GetProjectName'
    SELECT ProjectName FROM SQLLocator.Project WHERE ProjectID = @ProjectID;

IF @QueryType = N'Rename'
    UPDATE SQLLocator.Project SET ProjectName = ISNULL(@ProjectName, N'') WHERE ProjectID = @ProjectID;

-- SetProjectDesc: the description is built from the stored criteria, databases and tables.
IF @QueryType = N'SetProjectDesc'
BEGIN
    DECLARE @Desc nvarchar(4000), @Kind nvarchar(128), @Value1 nvarchar(4000), @Value2 nvarchar(4000);
    DECLARE @Date1 datetime, @Date2 datetime, @DatabaseName nvarchar(128), @NextName nvarchar(128);
    DECLARE @Databases nvarchar(4000), @TableCount int, @Objects nvarchar(50);
    SET @Desc = N'';
    SELECT TOP 1 @Kind = SettingName, @Value1 = SettingValue1, @Value2 = SettingValue2
    FROM SQLLocator.ProjectConfiguration
    WHERE ProjectID = @ProjectID AND SettingName IN (N'SearchForExactPhrase', N'SearchForAllTheseWords',
        N'SearchForOneOrMoreOfTheseWords', N'SearchNumericRange');
    SELECT TOP 1 @Date1 = SettingDateValue1, @Date2 = SettingDateValue2
    FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'SearchDateRange';

    IF @Kind = N'SearchForExactPhrase' SET @Desc = N'The exact phrase "' + ISNULL(@Value1, N'') + N'"';
    IF @Kind = N'SearchForAllTheseWords' SET @Desc = N'All of the words "' + ISNULL(@Value1, N'') + N'"';
    IF @Kind = N'SearchForOneOrMoreOfTheseWords' SET @Desc = N'One or more of the words "' + ISNULL(@Value1, N'') + N'"';
    IF @Kind = N'SearchNumericRange' SET @Desc = N'Numbers from ' + ISNULL(@Value1, N'') + N' to ' + ISNULL(@Value2, N'');
    IF @Kind LIKE N'SearchFor%' AND EXISTS (SELECT 1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID
        AND SettingName = N'InsensitiveCaseSearch' AND SettingValue1 = N'1')
        SET @Desc = @Desc + N' (case-insensitive)';
    IF @Date1 IS NOT NULL
    BEGIN
        IF @Kind IS NULL
            SET @Desc = N'Dates from ' + CONVERT(nvarchar(16), @Date1, 120) + N' to ' + CONVERT(nvarchar(16), @Date2, 120);
        ELSE
            SET @Desc = @Desc + N', dated from ' + CONVERT(nvarchar(16), @Date1, 120) + N' to ' + CONVERT(nvarchar(16), @Date2, 120);
    END

    SET @Databases = N'';
    SET @DatabaseName = N'';
    WHILE 1 = 1
    BEGIN
        SET @NextName = NULL;
        SELECT TOP 1 @NextName = DatabaseName FROM SQLLocator.ProjectDatabase
        WHERE ProjectID = @ProjectID AND DatabaseName > @DatabaseName ORDER BY DatabaseName;
        IF @NextName IS NULL BREAK;
        SET @Databases = @Databases + CASE WHEN @Databases = N'' THEN N'' ELSE N', ' END + @NextName;
        SET @DatabaseName = @NextName;
    END
    IF @Databases <> N'' SET @Desc = @Desc + N'; databases: ' + @Databases;

    SELECT @TableCount = COUNT(*) FROM SQLLocator.ProjectDatabaseSpecifiedTable WHERE ProjectID = @ProjectID;
    SET @Objects = N'tables and views';
    IF NOT EXISTS (SELECT 1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID
        AND SettingName = N'SearchThroughViews' AND SettingValue1 = N'1')
        SET @Objects = N'tables';
    ELSE IF NOT EXISTS (SELECT 1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID
        AND SettingName = N'SearchThroughTables' AND SettingValue1 = N'1')
        SET @Objects = N'views';
    IF @TableCount > 0
        SET @Desc = @Desc + N'; ' + CAST(@TableCount AS nvarchar(10)) + N' chosen ' + @Objects;
    ELSE
        SET @Desc = @Desc + N'; all ' + @Objects;

    UPDATE SQLLocator.Project SET ProjectDesc = LEFT(@Desc, 4000) WHERE ProjectID = @ProjectID;
END

-- List: the saved searches (a saved search has a description) owned by or shared with the caller, the most
-- recent first, as many as the MaxSearchesToDisplay setting allows.
IF @QueryType = N'List'
BEGIN
    DECLARE @MaxSearches int;
    SELECT @MaxSearches = CAST(SettingValue AS int) FROM SQLLocator.RepositorySetting WHERE SettingName = N'MaxSearchesToDisplay';
    IF @MaxSearches IS NULL SET @MaxSearches = 50;
    SELECT TOP (@MaxSearches) p.ProjectID, SUSER_SNAME() AS CurrentLogin, p.OwnerName, p.ProjectName, p.ProjectDesc, p.LastRanDate,
        CASE WHEN EXISTS (SELECT 1 FROM SQLLocator.ProjectSharing s WHERE s.ProjectID = p.ProjectID) THEN N'1' ELSE N'0' END AS Shared
    FROM SQLLocator.Project p
    WHERE p.ProjectDesc IS NOT NULL
        AND (p.OwnerName = SUSER_SNAME()
            OR EXISTS (SELECT 1 FROM SQLLocator.ProjectSharing s WHERE s.ProjectID = p.ProjectID AND s.UserName = SUSER_SNAME()))
    ORDER BY COALESCE(p.LastRanDate, p.CreatedDate) DESC, p.ProjectID DESC;
END

-- Sharing: the users are the repository database's users, named by principal_id (RepositoryUserID).
IF @QueryType = N'GetProjectSharing'
    SELECT d.principal_id AS RepositoryUserID, s.UserName
    FROM SQLLocator.ProjectSharing s JOIN sys.database_principals d ON d.name = s.UserName
    WHERE s.ProjectID = @ProjectID
    ORDER BY s.UserName;

IF @QueryType = N'DeleteProjectSharing'
    DELETE FROM SQLLocator.ProjectSharing WHERE ProjectID = @ProjectID;

-- SetProjectSharing: PROJECTSHARINGLIST is a comma list of principal_ids; it replaces the project's sharing.
IF @QueryType = N'SetProjectSharing'
BEGIN
    DECLARE @UserID TABLE (PrincipalID int);
    DECLARE @Rest nvarchar(4000), @Comma int;
    SET @Rest = ISNULL(@ProjectSharingList, N'') + N',';
    WHILE @Rest <> N''
    BEGIN
        SET @Comma = CHARINDEX(N',', @Rest);
        IF LTRIM(RTRIM(LEFT(@Rest, @Comma - 1))) <> N''
            INSERT INTO @UserID (PrincipalID) VALUES (CAST(LTRIM(RTRIM(LEFT(@Rest, @Comma - 1))) AS int));
        SET @Rest = SUBSTRING(@Rest, @Comma + 1, 4000);
    END
    DELETE FROM SQLLocator.ProjectSharing WHERE ProjectID = @ProjectID;
    INSERT INTO SQLLocator.ProjectSharing (ProjectID, UserName)
    SELECT @ProjectID, d.name FROM sys.database_principals d
    WHERE d.principal_id IN (SELECT PrincipalID FROM @UserID);
END

-- Delete: the project and every repository row keyed by it: first the rows keyed by one of its catalogued
-- objects (tables with a DBObjectID and no ProjectID), then every SQLLocator table with a ProjectID, the project
-- row last. The per-project schema goes with ProjectSchema, run next.
IF @QueryType = N'Delete'
BEGIN
    DECLARE @KeyedTable TABLE (TableID int IDENTITY(1,1) PRIMARY KEY, TableName nvarchar(128), KeyColumn nvarchar(128));
    DECLARE @TableID int, @NextID int, @TableName nvarchar(128), @KeyColumn nvarchar(128), @sql nvarchar(4000);
    IF OBJECT_ID(N'SQLLocator.DBObject') IS NOT NULL
        INSERT INTO @KeyedTable (TableName, KeyColumn)
        SELECT c.TABLE_NAME, N'DBObjectID'
        FROM INFORMATION_SCHEMA.COLUMNS c JOIN INFORMATION_SCHEMA.TABLES t
            ON t.TABLE_SCHEMA = c.TABLE_SCHEMA AND t.TABLE_NAME = c.TABLE_NAME AND t.TABLE_TYPE = N'BASE TABLE'
        WHERE c.TABLE_SCHEMA = N'SQLLocator' AND c.COLUMN_NAME = N'DBObjectID' AND c.TABLE_NAME <> N'DBObject'
            AND NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS p
                WHERE p.TABLE_SCHEMA = c.TABLE_SCHEMA AND p.TABLE_NAME = c.TABLE_NAME AND p.COLUMN_NAME = N'ProjectID');
    INSERT INTO @KeyedTable (TableName, KeyColumn)
    SELECT c.TABLE_NAME, N'ProjectID'
    FROM INFORMATION_SCHEMA.COLUMNS c JOIN INFORMATION_SCHEMA.TABLES t
        ON t.TABLE_SCHEMA = c.TABLE_SCHEMA AND t.TABLE_NAME = c.TABLE_NAME AND t.TABLE_TYPE = N'BASE TABLE'
    WHERE c.TABLE_SCHEMA = N'SQLLocator' AND c.COLUMN_NAME = N'ProjectID' AND c.TABLE_NAME NOT IN (N'Project', N'DBObject');
    IF OBJECT_ID(N'SQLLocator.DBObject') IS NOT NULL
        INSERT INTO @KeyedTable (TableName, KeyColumn) VALUES (N'DBObject', N'ProjectID');
    INSERT INTO @KeyedTable (TableName, KeyColumn) VALUES (N'Project', N'ProjectID');

    SET @TableID = 0;
    WHILE 1 = 1
    BEGIN
        SET @NextID = NULL;
        SELECT TOP 1 @NextID = TableID, @TableName = TableName, @KeyColumn = KeyColumn
        FROM @KeyedTable WHERE TableID > @TableID ORDER BY TableID;
        IF @NextID IS NULL BREAK;
        SET @TableID = @NextID;
        IF @KeyColumn = N'ProjectID'
            SET @sql = N'DELETE FROM SQLLocator.' + QUOTENAME(@TableName) + N' WHERE ProjectID = @ProjectID';
        ELSE
            SET @sql = N'DELETE FROM SQLLocator.' + QUOTENAME(@TableName)
                + N' WHERE DBObjectID IN (SELECT DBObjectID FROM SQLLocator.DBObject WHERE ProjectID = @ProjectID)';
        EXEC sp_executesql @sql, N'@ProjectID int', @ProjectID = @ProjectID;
    END
END
