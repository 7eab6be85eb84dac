-- RepositorySettingSetup: reads, writes and prepopulates the repository settings (placeholders <<QUERYTYPE>>, <<SETTINGVALUE>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @SettingValue nvarchar(4000);
SET @SettingValue = <<SETTINGVALUE>>;

-- Prepopulate: @SettingValue is the program's repository version (gstrBackendVersion); the other settings get
-- their defaults only where missing, so a rerun keeps the user's choices.
IF @QueryType = N'Prepopulate'
BEGIN
    DECLARE @Default TABLE (SettingName nvarchar(128), SettingValue nvarchar(4000));
    INSERT INTO @Default (SettingName, SettingValue)
    SELECT N'MaxQuerySuggestionsToDisplay', N'10'
    UNION ALL SELECT N'MaxSearchesToDisplay', N'50'
    UNION ALL SELECT N'SuggestionsPerColumn', N'5000'
    UNION ALL SELECT N'IncludeTables', N'1'
    UNION ALL SELECT N'IncludeViews', N'0'
    UNION ALL SELECT N'InsensitiveCaseSearch', N'0'
    UNION ALL SELECT N'ValidateNoiseWords', N'0'
    UNION ALL SELECT N'ValidateWordEndings', N'0';
    INSERT INTO SQLLocator.RepositorySetting (SettingName, SettingValue)
    SELECT d.SettingName, d.SettingValue FROM @Default d
    WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.RepositorySetting s WHERE s.SettingName = d.SettingName);

    UPDATE SQLLocator.RepositorySetting SET SettingValue = @SettingValue WHERE SettingName = N'RepositoryVersion';
    IF @@ROWCOUNT = 0
        INSERT INTO SQLLocator.RepositorySetting (SettingName, SettingValue) VALUES (N'RepositoryVersion', @SettingValue);
END

-- Get<Setting> and Set<Setting>: one setting, named after the first three letters of the query type. A value
-- may come bare (25) or quoted (N'25'); it is kept as text. Get returns one row, the default where none is stored.
DECLARE @SettingName nvarchar(128);
SET @SettingName = SUBSTRING(@QueryType, 4, 128);
IF @SettingName IN (N'MaxQuerySuggestionsToDisplay', N'MaxSearchesToDisplay', N'SuggestionsPerColumn', N'IncludeTables',
    N'IncludeViews', N'InsensitiveCaseSearch', N'ValidateNoiseWords', N'ValidateWordEndings')
BEGIN
    IF LEFT(@QueryType, 3) = N'Get'
        SELECT ISNULL((SELECT SettingValue FROM SQLLocator.RepositorySetting WHERE SettingName = @SettingName),
            CASE @SettingName WHEN N'MaxQuerySuggestionsToDisplay' THEN N'10' WHEN N'MaxSearchesToDisplay' THEN N'50'
                WHEN N'SuggestionsPerColumn' THEN N'5000' WHEN N'IncludeTables' THEN N'1' ELSE N'0' END) AS SettingValue;
    IF LEFT(@QueryType, 3) = N'Set'
    BEGIN
        UPDATE SQLLocator.RepositorySetting SET SettingValue = LTRIM(RTRIM(@SettingValue)) WHERE SettingName = @SettingName;
        IF @@ROWCOUNT = 0
            INSERT INTO SQLLocator.RepositorySetting (SettingName, SettingValue) VALUES (@SettingName, LTRIM(RTRIM(@SettingValue)));
    END
END

-- GetRepositoryUsers: the repository database's users (principal_id as RepositoryUserID, name) to share with.
IF @QueryType = N'GetRepositoryUsers'
    SELECT principal_id AS RepositoryUserID, name AS UserName
    FROM sys.database_principals
    WHERE type IN (N'S', N'U', N'G') AND name NOT IN (N'dbo', N'guest', N'INFORMATION_SCHEMA', N'sys')
    ORDER BY name;
