-- NoiseWordSetup: adds, deletes and prepopulates the noise (stop) words (placeholders <<QUERYTYPE>>, <<NOISEWORD>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @NoiseWord nvarchar(100);
SET @NoiseWord = <<NOISEWORD>>;

-- Prepopulate: common English words, added where missing.
IF @QueryType = N'Prepopulate'
BEGIN
    DECLARE @Word TABLE (NoiseWord nvarchar(100));
    INSERT INTO @Word (NoiseWord)
    SELECT N'a' UNION ALL SELECT N'about' UNION ALL SELECT N'an' UNION ALL SELECT N'and' UNION ALL SELECT N'are'
    UNION ALL SELECT N'as' UNION ALL SELECT N'at' UNION ALL SELECT N'be' UNION ALL SELECT N'but' UNION ALL SELECT N'by'
    UNION ALL SELECT N'for' UNION ALL SELECT N'from' UNION ALL SELECT N'has' UNION ALL SELECT N'have' UNION ALL SELECT N'he'
    UNION ALL SELECT N'her' UNION ALL SELECT N'his' UNION ALL SELECT N'i' UNION ALL SELECT N'if' UNION ALL SELECT N'in'
    UNION ALL SELECT N'is' UNION ALL SELECT N'it' UNION ALL SELECT N'its' UNION ALL SELECT N'no' UNION ALL SELECT N'not'
    UNION ALL SELECT N'of' UNION ALL SELECT N'on' UNION ALL SELECT N'or' UNION ALL SELECT N'she' UNION ALL SELECT N'so'
    UNION ALL SELECT N'that' UNION ALL SELECT N'the' UNION ALL SELECT N'their' UNION ALL SELECT N'them' UNION ALL SELECT N'then'
    UNION ALL SELECT N'there' UNION ALL SELECT N'these' UNION ALL SELECT N'they' UNION ALL SELECT N'this' UNION ALL SELECT N'to'
    UNION ALL SELECT N'was' UNION ALL SELECT N'we' UNION ALL SELECT N'were' UNION ALL SELECT N'what' UNION ALL SELECT N'when'
    UNION ALL SELECT N'which' UNION ALL SELECT N'who' UNION ALL SELECT N'will' UNION ALL SELECT N'with' UNION ALL SELECT N'you';
    INSERT INTO SQLLocator.NoiseWord (NoiseWord)
    SELECT w.NoiseWord FROM @Word w
    WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.NoiseWord n WHERE n.NoiseWord = w.NoiseWord);
END

-- GetNoiseWords: the noise words in order (read by gGetNoiseWords).
IF @QueryType = N'GetNoiseWords'
    SELECT NoiseWord FROM SQLLocator.NoiseWord ORDER BY NoiseWord;

IF @QueryType = N'AddNoiseWord'
    IF NOT EXISTS (SELECT 1 FROM SQLLocator.NoiseWord WHERE NoiseWord = @NoiseWord)
        INSERT INTO SQLLocator.NoiseWord (NoiseWord) VALUES (@NoiseWord);

IF @QueryType = N'DeleteNoiseWord'
    DELETE FROM SQLLocator.NoiseWord WHERE NoiseWord = @NoiseWord;
