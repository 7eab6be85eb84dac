-- ProjectSearchClauseSetup: rebuilds the project's search clause and search words from its saved definition (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @Kind char(1), @TextMode nvarchar(20), @Text nvarchar(4000), @CaseInsensitive int, @DateFilter int;
DECLARE @NumberFrom decimal(38,10), @NumberTo decimal(38,10), @DateFrom datetime, @DateTo datetime;
DECLARE @IncludeTables int, @IncludeViews int, @Value nvarchar(4000), @Value2 nvarchar(4000);
DECLARE @CharacterName nvarchar(100), @Character1 int, @Character2 int, @Position int, @WordNumber int, @Word nvarchar(4000);

IF NOT EXISTS (SELECT 1 FROM SQLLocator.Project WHERE ProjectID = @ProjectID)
    RETURN;

SELECT TOP 1 @TextMode = CASE SettingName WHEN N'SearchForExactPhrase' THEN N'ExactPhrase'
        WHEN N'SearchForAllTheseWords' THEN N'AllWords' ELSE N'AnyWord' END, @Text = SettingValue1
FROM SQLLocator.ProjectConfiguration
WHERE ProjectID = @ProjectID AND SettingName IN (N'SearchForExactPhrase', N'SearchForAllTheseWords', N'SearchForOneOrMoreOfTheseWords');

SELECT TOP 1 @Value = SettingValue1, @Value2 = SettingValue2
FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'SearchNumericRange';

IF @TextMode IS NOT NULL
    SET @Kind = 'T';
ELSE IF @Value IS NOT NULL
BEGIN
    SET @Kind = 'N';
    SET @NumberFrom = CAST(REPLACE(@Value, N',', N'.') AS decimal(38,10));
    SET @NumberTo = CAST(REPLACE(@Value2, N',', N'.') AS decimal(38,10));
END
ELSE
    SET @Kind = 'D';

-- A date search keeps its range in SearchDateRange; a text or number search keeps its date filter there.
SELECT TOP 1 @DateFrom = SettingDateValue1, @DateTo = SettingDateValue2
FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'SearchDateRange';
SET @DateFilter = 0;
IF @Kind <> 'D' AND @DateFrom IS NOT NULL
    SET @DateFilter = 1;

SET @Value = NULL;
SELECT TOP 1 @Value = SettingValue1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'InsensitiveCaseSearch';
IF @Value IS NULL
    SELECT @Value = SettingValue FROM SQLLocator.RepositorySetting WHERE SettingName = N'InsensitiveCaseSearch';
SET @CaseInsensitive = CASE WHEN @Value = N'0' THEN 0 ELSE 1 END;

SET @Value = NULL;
SELECT TOP 1 @Value = SettingValue1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'SearchThroughTables';
IF @Value IS NULL
    SELECT @Value = SettingValue FROM SQLLocator.RepositorySetting WHERE SettingName = N'IncludeTables';
SET @IncludeTables = CASE WHEN @Value = N'0' THEN 0 ELSE 1 END;

SET @Value = NULL;
SELECT TOP 1 @Value = SettingValue1 FROM SQLLocator.ProjectConfiguration WHERE ProjectID = @ProjectID AND SettingName = N'SearchThroughViews';
IF @Value IS NULL
    SELECT @Value = SettingValue FROM SQLLocator.RepositorySetting WHERE SettingName = N'IncludeViews';
SET @IncludeViews = CASE WHEN @Value = N'1' THEN 1 ELSE 0 END;

-- Special text tokens |{name}| become their characters.
SET @CharacterName = N'';
WHILE @Text IS NOT NULL AND CHARINDEX(N'|{', @Text) > 0
BEGIN
    SET @Character1 = NULL;
    SELECT TOP 1 @CharacterName = CharacterName, @Character1 = Character1Ascii, @Character2 = Character2Ascii
    FROM SQLLocator.CharacterMap WHERE CharacterName > @CharacterName ORDER BY CharacterName;
    IF @Character1 IS NULL BREAK;
    SET @Text = REPLACE(@Text, N'|{' + @CharacterName + N'}|', NCHAR(@Character1) + ISNULL(NCHAR(@Character2), N''));
END

DELETE FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;
INSERT INTO SQLLocator.ProjectSearchClause (ProjectID, SearchKind, TextMode, SearchText, CaseInsensitive, NumberFrom, NumberTo,
    DateFrom, DateTo, DateFilter, DateFilterFrom, DateFilterTo, IncludeTables, IncludeViews)
SELECT @ProjectID, @Kind, @TextMode, @Text, @CaseInsensitive, @NumberFrom, @NumberTo,
    CASE WHEN @Kind = 'D' THEN @DateFrom END, CASE WHEN @Kind = 'D' THEN @DateTo END, @DateFilter,
    CASE WHEN @DateFilter = 1 THEN @DateFrom END, CASE WHEN @DateFilter = 1 THEN @DateTo END, @IncludeTables, @IncludeViews;

-- The phrase is one word; the word searches split the text at spaces.
DELETE FROM SQLLocator.ProjectSearchWord WHERE ProjectID = @ProjectID;
IF @TextMode = N'ExactPhrase' AND @Text <> N''
    INSERT INTO SQLLocator.ProjectSearchWord (ProjectID, WordNumber, Word) VALUES (@ProjectID, 1, @Text);
ELSE IF @TextMode IS NOT NULL
BEGIN
    SET @WordNumber = 0;
    SET @Text = @Text + N' ';
    WHILE LEN(@Text) > 0
    BEGIN
        SET @Position = CHARINDEX(N' ', @Text);
        IF @Position = 0
            SET @Position = LEN(@Text) + 1;
        SET @Word = LEFT(@Text, @Position - 1);
        SET @Text = SUBSTRING(@Text, @Position + 1, 4000);
        IF @Word <> N''
        BEGIN
            SET @WordNumber = @WordNumber + 1;
            INSERT INTO SQLLocator.ProjectSearchWord (ProjectID, WordNumber, Word) VALUES (@ProjectID, @WordNumber, @Word);
        END
    END
END
