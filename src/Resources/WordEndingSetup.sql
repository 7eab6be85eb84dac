-- WordEndingSetup: adds, deletes and prepopulates the word endings (placeholders <<QUERYTYPE>>, <<ENDING>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @Ending nvarchar(100);
SET @Ending = <<ENDING>>;

-- Prepopulate: common English endings, added where missing.
IF @QueryType = N'Prepopulate'
BEGIN
    DECLARE @Word TABLE (WordEnding nvarchar(100));
    INSERT INTO @Word (WordEnding)
    SELECT N's' UNION ALL SELECT N'es' UNION ALL SELECT N'ed' UNION ALL SELECT N'ing' UNION ALL SELECT N'er'
    UNION ALL SELECT N'est' UNION ALL SELECT N'ly' UNION ALL SELECT N'ies' UNION ALL SELECT N'ied' UNION ALL SELECT N'''s';
    INSERT INTO SQLLocator.WordEnding (WordEnding)
    SELECT w.WordEnding FROM @Word w
    WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.WordEnding e WHERE e.WordEnding = w.WordEnding);
END

-- GetWordEndings: the word endings in order (read by gGetWordEndings).
IF @QueryType = N'GetWordEndings'
    SELECT WordEnding FROM SQLLocator.WordEnding ORDER BY WordEnding;

IF @QueryType = N'AddWordEnding'
    IF NOT EXISTS (SELECT 1 FROM SQLLocator.WordEnding WHERE WordEnding = @Ending)
        INSERT INTO SQLLocator.WordEnding (WordEnding) VALUES (@Ending);

IF @QueryType = N'DeleteWordEnding'
    DELETE FROM SQLLocator.WordEnding WHERE WordEnding = @Ending;
