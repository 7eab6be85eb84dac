-- CharacterMapSetup: lists and prepopulates the special characters a search may name as |name| (placeholder <<QUERYTYPE>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;

-- Prepopulate: the control characters, added where missing (Character2Ascii for two-character pairs).
IF @QueryType = N'Prepopulate'
BEGIN
    DECLARE @Map TABLE (CharacterName nvarchar(100), Character1Ascii int, Character2Ascii int);
    INSERT INTO @Map (CharacterName, Character1Ascii, Character2Ascii)
    SELECT N'carriage return + line feed combo', 13, 10
    UNION ALL SELECT N'carriage return', 13, NULL
    UNION ALL SELECT N'line feed', 10, NULL
    UNION ALL SELECT N'horizontal tabulation', 9, NULL;
    INSERT INTO SQLLocator.CharacterMap (CharacterName, Character1Ascii, Character2Ascii)
    SELECT m.CharacterName, m.Character1Ascii, m.Character2Ascii FROM @Map m
    WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.CharacterMap c WHERE c.CharacterName = m.CharacterName);
END

-- ListSpecialCharacters: name, character 1 code, character 2 code (NULL for a single character).
IF @QueryType = N'ListSpecialCharacters'
    SELECT CharacterName, Character1Ascii, Character2Ascii FROM SQLLocator.CharacterMap ORDER BY CharacterName;

-- ListUnicodeCharacters: rows of 200 characters, one a column: Latin-1 Supplement and Latin Extended
-- (U+00A1 to U+0230), then Greek and Cyrillic (U+0370 to U+04AF).
IF @QueryType = N'ListUnicodeCharacters'
BEGIN
    DECLARE @Column int, @sql nvarchar(max);
    CREATE TABLE #Block (FirstCode int);
    INSERT INTO #Block (FirstCode) SELECT 161 UNION ALL SELECT 361 UNION ALL SELECT 880 UNION ALL SELECT 1080;
    SET @sql = N'SELECT ';
    SET @Column = 0;
    WHILE @Column < 200
    BEGIN
        SET @sql = @sql + CASE WHEN @Column > 0 THEN N', ' ELSE N'' END
            + N'NCHAR(FirstCode + ' + CAST(@Column AS nvarchar(3)) + N') AS C' + CAST(@Column AS nvarchar(3));
        SET @Column = @Column + 1;
    END
    SET @sql = @sql + N' FROM #Block ORDER BY FirstCode';
    EXEC (@sql);
    DROP TABLE #Block;
END
