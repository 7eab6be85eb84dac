-- ProjectConfigurationMaint: reads and writes a project's search settings, one SQLLocator.ProjectConfiguration row each (placeholders QUERYTYPE, PROJECTID, SETTINGVALUE1, SETTINGVALUE2, SETTINGDATEVALUE1, SETTINGDATEVALUE2)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @SettingValue1 nvarchar(4000);
SET @SettingValue1 = <<SETTINGVALUE1>>;
DECLARE @SettingValue2 nvarchar(4000);
SET @SettingValue2 = <<SETTINGVALUE2>>;
-- The dates come as ISO 8601 text (yyyy-mm-ddThh:mi:ss) or NULL.
DECLARE @SettingDateValue1 datetime;
SET @SettingDateValue1 = CONVERT(datetime, <<SETTINGDATEVALUE1>>, 126);
DECLARE @SettingDateValue2 datetime;
SET @SettingDateValue2 = CONVERT(datetime, <<SETTINGDATEVALUE2>>, 126);

-- Each Add, Set and Get query type names its setting after the first three letters.
DECLARE @SettingName nvarchar(128), @Value nvarchar(4000), @Value2 nvarchar(4000), @DateValue datetime;
SET @SettingName = SUBSTRING(@QueryType, 4, 128);

-- DeleteAllSearchFor: the search-for rows and date ranges; case, tables, views, TOP and ReplaceWith stay.
IF @QueryType = N'DeleteAllSearchFor'
    DELETE FROM SQLLocator.ProjectConfiguration
    WHERE ProjectID = @ProjectID AND SettingName IN (N'SearchForExactPhrase', N'SearchForAllTheseWords',
        N'SearchForOneOrMoreOfTheseWords', N'SearchNumericRange', N'SearchDateRange');

IF @QueryType IN (N'AddSearchForExactPhrase', N'AddSearchForAllTheseWords', N'AddSearchForOneOrMoreOfTheseWords',
    N'AddSearchNumericRange', N'AddSearchDateRange')
    INSERT INTO SQLLocator.ProjectConfiguration (ProjectID, SettingName, SettingValue1, SettingValue2, SettingDateValue1, SettingDateValue2)
    VALUES (@ProjectID, @SettingName, @SettingValue1, @SettingValue2, @SettingDateValue1, @SettingDateValue2);

-- The Set query types replace the project's one row of their setting.
IF @QueryType IN (N'SetInsensitiveCaseSearch', N'SetSearchThroughTables', N'SetSearchThroughViews', N'SetTOP', N'SetReplaceWith')
BEGIN
    DELETE FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = @SettingName;
    INSERT INTO SQLLocator.ProjectConfiguration (ProjectID, SettingName, SettingValue1, SettingValue2, SettingDateValue1, SettingDateValue2)
    VALUES (@ProjectID, @SettingName, @SettingValue1, @SettingValue2, @SettingDateValue1, @SettingDateValue2);
END

-- GetSearchForInfo: the text or number criteria (name, value 1, value 2).
IF @QueryType = N'GetSearchForInfo'
    SELECT SettingName, SettingValue1, SettingValue2
    FROM SQLLocator.ProjectConfiguration
    WHERE ProjectID = @ProjectID AND SettingName IN (N'SearchForExactPhrase', N'SearchForAllTheseWords',
        N'SearchForOneOrMoreOfTheseWords', N'SearchNumericRange');

-- GetSearchForDateInfo: the date range (name, from, to).
IF @QueryType = N'GetSearchForDateInfo'
    SELECT SettingName, SettingDateValue1, SettingDateValue2
    FROM SQLLocator.ProjectConfiguration
    WHERE ProjectID = @ProjectID AND SettingName = N'SearchDateRange'
        AND SettingDateValue1 IS NOT NULL AND SettingDateValue2 IS NOT NULL;

-- The switches are '1' or '0', the repository's default where the project has none stored.
IF @QueryType IN (N'GetInsensitiveCaseSearch', N'GetSearchThroughTables', N'GetSearchThroughViews')
BEGIN
    SELECT @Value = SettingValue1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = @SettingName;
    IF @Value IS NULL
        SELECT @Value = SettingValue FROM SQLLocator.RepositorySetting
        WHERE SettingName = CASE @SettingName WHEN N'SearchThroughTables' THEN N'IncludeTables'
            WHEN N'SearchThroughViews' THEN N'IncludeViews' ELSE N'InsensitiveCaseSearch' END;
    IF @Value IS NULL OR @Value <> N'1' SET @Value = N'0';
    -- The case switch is read from the second column, the other two from the first.
    IF @QueryType = N'GetInsensitiveCaseSearch'
        SELECT @SettingName AS SettingName, @Value AS SettingValue1;
    ELSE
        SELECT @Value AS SettingValue1, @SettingName AS SettingName;
END

-- GetTOP: the rows to show for each table, 100 where none is stored.
IF @QueryType = N'GetTOP'
BEGIN
    SELECT @Value = SettingValue1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'TOP';
    SELECT ISNULL(@Value, N'100') AS SettingValue1;
END

-- GetReplaceWith: always one row (value, type tag TXT/NUM/D8T, date), NULLs where nothing is stored.
IF @QueryType = N'GetReplaceWith'
BEGIN
    SELECT @Value = SettingValue1, @Value2 = SettingValue2, @DateValue = SettingDateValue1
    FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'ReplaceWith';
    SELECT @Value AS SettingValue1, @Value2 AS SettingValue2, @DateValue AS SettingDateValue1;
END
