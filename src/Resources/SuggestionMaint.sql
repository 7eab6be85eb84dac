-- SuggestionMaint: collects search suggestions (words of 3 to 20 characters) from a database's rows, counts, lists and removes them (placeholders QUERYTYPE, DATABASENAME, INPUTTEXT)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;
DECLARE @InputText nvarchar(4000);
SET @InputText = <<INPUTTEXT>>;

-- SuggestionsExistsCheck and GetSuggestionsGeneratedCount: the number of suggestions ('0' means none yet).
IF @QueryType IN (N'SuggestionsExistsCheck', N'GetSuggestionsGeneratedCount')
    SELECT COUNT(*) AS SuggestionCount FROM SQLLocator.Suggestion;

-- DatabasesInLastBuild: the latest collection of each database (name, suggestions, tables, start, end).
IF @QueryType = N'DatabasesInLastBuild'
    SELECT DatabaseName, SuggestionCount, TableCount, StartDate, EndDate
    FROM SQLLocator.SuggestionBuild
    ORDER BY DatabaseName;

IF @QueryType = N'DeleteAllSuggestions'
BEGIN
    DELETE FROM SQLLocator.Suggestion;
    DELETE FROM SQLLocator.SuggestionBuild;
END

-- StartBuild: samples up to SuggestionsPerColumn rows of each character column of each table of the database,
-- splits the values into words at spaces and punctuation and keeps the new words of 3 to 20 characters. The
-- database's build row is written before the work (no end date) and completed after it.
IF @QueryType = N'StartBuild'
BEGIN
    DECLARE @PerColumn int, @ColumnID int, @NextID int, @SchemaName nvarchar(128), @TableName nvarchar(128);
    DECLARE @ColumnName nvarchar(128), @sql nvarchar(4000), @Found int, @Tables int;
    SELECT @PerColumn = CAST(SettingValue AS int) FROM SQLLocator.RepositorySetting WHERE SettingName = N'SuggestionsPerColumn';
    IF @PerColumn IS NULL SET @PerColumn = 5000;

    DELETE FROM SQLLocator.SuggestionBuild WHERE DatabaseName = @DatabaseName;
    INSERT INTO SQLLocator.SuggestionBuild (DatabaseName, SuggestionCount, TableCount, StartDate, EndDate)
    VALUES (@DatabaseName, 0, 0, GETDATE(), NULL);

    CREATE TABLE #Column (ColumnID int IDENTITY(1,1) PRIMARY KEY, SchemaName nvarchar(128), TableName nvarchar(128), ColumnName nvarchar(128));
    CREATE TABLE #Value (Padded nvarchar(4000));
    CREATE TABLE #Word (Word nvarchar(20));
    CREATE TABLE #Digit (d int);
    CREATE TABLE #Number (n int PRIMARY KEY);
    INSERT INTO #Digit (d) SELECT 0 UNION ALL SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4
        UNION ALL SELECT 5 UNION ALL SELECT 6 UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9;
    INSERT INTO #Number (n) SELECT a.d + 10 * b.d + 100 * c.d + 1000 * e.d + 1
        FROM #Digit a CROSS JOIN #Digit b CROSS JOIN #Digit c CROSS JOIN #Digit e;

    SET @sql = N'SELECT c.TABLE_SCHEMA, c.TABLE_NAME, c.COLUMN_NAME FROM ' + QUOTENAME(@DatabaseName) + N'.INFORMATION_SCHEMA.COLUMNS c '
        + N'JOIN ' + QUOTENAME(@DatabaseName) + N'.INFORMATION_SCHEMA.TABLES t ON t.TABLE_SCHEMA = c.TABLE_SCHEMA AND t.TABLE_NAME = c.TABLE_NAME '
        + N'WHERE t.TABLE_TYPE = ''BASE TABLE'' AND c.DATA_TYPE IN (''char'', ''varchar'', ''nchar'', ''nvarchar'', ''text'', ''ntext'') '
        + N'ORDER BY c.TABLE_SCHEMA, c.TABLE_NAME, c.ORDINAL_POSITION';
    INSERT INTO #Column (SchemaName, TableName, ColumnName) EXEC (@sql);
    SELECT @Tables = COUNT(*) FROM (SELECT DISTINCT SchemaName, TableName FROM #Column) x;

    SET @ColumnID = 0;
    WHILE 1 = 1
    BEGIN
        SET @NextID = NULL;
        SELECT TOP 1 @NextID = ColumnID, @SchemaName = SchemaName, @TableName = TableName, @ColumnName = ColumnName
        FROM #Column WHERE ColumnID > @ColumnID ORDER BY ColumnID;
        IF @NextID IS NULL BREAK;
        SET @ColumnID = @NextID;

        SET @sql = N'SELECT TOP (@PerColumn) N'' '' + CAST(' + QUOTENAME(@ColumnName) + N' AS nvarchar(3990)) + N'' '' FROM '
            + QUOTENAME(@DatabaseName) + N'.' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@TableName)
            + N' WHERE ' + QUOTENAME(@ColumnName) + N' IS NOT NULL';
        INSERT INTO #Value (Padded) EXEC sp_executesql @sql, N'@PerColumn int', @PerColumn = @PerColumn;

        -- Punctuation and control characters become spaces; a word is what lies between two spaces.
        UPDATE #Value SET Padded = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(
            REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(Padded,
            N',', N' '), N'.', N' '), N';', N' '), N':', N' '), N'!', N' '), N'?', N' '), N'"', N' '), N'(', N' '), N')', N' '),
            N'[', N' '), N']', N' '), N'/', N' '), N'\', N' '), N'|', N' '), N'-', N' '), N'*', N' '),
            NCHAR(9), N' '), NCHAR(10), N' '), NCHAR(13), N' '), N'_', N' ');
        INSERT INTO #Word (Word)
        SELECT DISTINCT SUBSTRING(v.Padded, n.n + 1, CHARINDEX(N' ', v.Padded, n.n + 1) - n.n - 1)
        FROM #Value v JOIN #Number n ON n.n <= LEN(v.Padded) AND SUBSTRING(v.Padded, n.n, 1) = N' '
        WHERE CHARINDEX(N' ', v.Padded, n.n + 1) - n.n - 1 BETWEEN 3 AND 20;
        DELETE FROM #Value;
    END

    INSERT INTO SQLLocator.Suggestion (Suggestion)
    SELECT w.Word FROM #Word w
    WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.Suggestion s WHERE s.Suggestion = w.Word)
    GROUP BY w.Word;
    SELECT @Found = COUNT(*) FROM (SELECT DISTINCT Word FROM #Word) x;

    UPDATE SQLLocator.SuggestionBuild SET SuggestionCount = @Found, TableCount = @Tables, EndDate = GETDATE()
    WHERE DatabaseName = @DatabaseName;
    DROP TABLE #Column;
    DROP TABLE #Value;
    DROP TABLE #Word;
    DROP TABLE #Digit;
    DROP TABLE #Number;
END
