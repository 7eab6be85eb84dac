-- ValidateRepository: the stored repository version of a database, or whether it holds no user objects (placeholders <<QUERYTYPE>>, <<DATABASENAME>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;
DECLARE @sql nvarchar(max);

-- REPOSITORY_VERSION: exactly one row, the RepositoryVersion setting ('' when there is none).
IF @QueryType = N'REPOSITORY_VERSION'
BEGIN
    DECLARE @Version TABLE (SettingValue nvarchar(4000));
    IF OBJECT_ID(QUOTENAME(@DatabaseName) + N'.SQLLocator.RepositorySetting') IS NOT NULL
    BEGIN
        SET @sql = N'SELECT SettingValue FROM ' + QUOTENAME(@DatabaseName) + N'.SQLLocator.RepositorySetting WHERE SettingName = N''RepositoryVersion''';
        INSERT INTO @Version (SettingValue) EXEC (@sql);
    END
    SELECT ISNULL((SELECT TOP 1 SettingValue FROM @Version), N'') AS RepositoryVersion;
END

-- DB_IS_EMPTY: exactly one row, 1 when the database holds no user tables, views, procedures or functions, else 0.
IF @QueryType = N'DB_IS_EMPTY'
BEGIN
    DECLARE @Count TABLE (ObjectCount int);
    SET @sql = N'SELECT COUNT(*) FROM ' + QUOTENAME(@DatabaseName) + N'.sys.objects WHERE is_ms_shipped = 0 AND type IN (''U'', ''V'', ''P'', ''FN'', ''IF'', ''TF'')';
    INSERT INTO @Count (ObjectCount) EXEC (@sql);
    SELECT CASE WHEN (SELECT TOP 1 ObjectCount FROM @Count) = 0 THEN 1 ELSE 0 END AS IsEmpty;
END
