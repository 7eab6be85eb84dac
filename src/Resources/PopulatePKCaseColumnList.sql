-- PopulatePKCaseColumnList: per scripted object, the expression that writes the SET list of a stored row's matched cells for the UPDATE script; a text search puts the new value in place of each search word, a number or date search in place of the cell (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
DECLARE @Start nvarchar(20), @Stop nvarchar(20), @NewValue nvarchar(60);
SET @Start = N'STARTMÏLËÐ';
SET @Stop = N'STOPMÏLËÐ';
-- the script form puts the value typed in frmSetReplaceWith in place of the token, between the markers
SET @NewValue = @Start + N'|{@NewValue@}|' + @Stop;
DECLARE @Kind char(1), @Collation nvarchar(40), @DBObjectID int, @ColumnOrder int, @ColumnName nvarchar(128);
DECLARE @WordNumber int, @Word nvarchar(max), @Item nvarchar(max), @Set nvarchar(max);

SELECT @Kind = SearchKind,
    @Collation = CASE WHEN CaseInsensitive = 1 THEN N'Latin1_General_CI_AS' ELSE N'Latin1_General_CS_AS' END
FROM SQLLocator.ProjectSearchClause WHERE ProjectID = @ProjectID;

-- e.g. CASE WHEN M3 = 1 THEN N', [Name] = REPLACE(...)' ELSE N'' END + CASE WHEN M5 = 1 ...: the searched columns with
-- their match flags (M<ColumnOrder>) in the stored-rows table
SET @DBObjectID = 0;
WHILE 1 = 1
BEGIN
    SELECT @DBObjectID = MIN(DBObjectID) FROM SQLLocator.ScriptObject
    WHERE ProjectID = @ProjectID AND WhereExpression IS NOT NULL AND DBObjectID > @DBObjectID;
    IF @DBObjectID IS NULL BREAK;

    SET @Set = N'';
    SET @ColumnOrder = 0;
    WHILE 1 = 1
    BEGIN
        SELECT @ColumnOrder = MIN(ColumnOrder) FROM SQLLocator.DBObjectColumn
        WHERE DBObjectID = @DBObjectID AND IsSearched = 1 AND ColumnOrder > @ColumnOrder;
        IF @ColumnOrder IS NULL BREAK;
        SELECT @ColumnName = ColumnName FROM SQLLocator.DBObjectColumn WHERE DBObjectID = @DBObjectID AND ColumnOrder = @ColumnOrder;

        IF @Kind = 'T'
        BEGIN
            -- REPLACE(REPLACE(CAST([Name] AS nvarchar(max)) COLLATE ..., N'word1', N'new'), N'word2', N'new')
            SET @Item = N'CAST(' + QUOTENAME(@ColumnName) + N' AS nvarchar(max)) COLLATE ' + @Collation;
            SET @WordNumber = 0;
            WHILE 1 = 1
            BEGIN
                SELECT @WordNumber = MIN(WordNumber) FROM SQLLocator.ProjectSearchWord WHERE ProjectID = @ProjectID AND WordNumber > @WordNumber;
                IF @WordNumber IS NULL BREAK;
                SELECT @Word = Word FROM SQLLocator.ProjectSearchWord WHERE ProjectID = @ProjectID AND WordNumber = @WordNumber;
                -- quotes doubled; tabs and line breaks written as NCHAR() outside the literal
                SET @Word = REPLACE(@Word, N'''', N'''''');
                SET @Word = REPLACE(@Word, NCHAR(13), @Stop + N' + NCHAR(13) + ' + @Start);
                SET @Word = REPLACE(@Word, NCHAR(10), @Stop + N' + NCHAR(10) + ' + @Start);
                SET @Word = REPLACE(@Word, NCHAR(9), @Stop + N' + NCHAR(9) + ' + @Start);
                SET @Item = N'REPLACE(' + @Item + N', ' + @Start + @Word + @Stop + N', ' + @NewValue + N')';
            END
        END
        ELSE
            SET @Item = @NewValue;
        SET @Item = N', ' + QUOTENAME(@ColumnName) + N' = ' + @Item;

        SET @Set = @Set + CASE WHEN @Set = N'' THEN N'' ELSE N' + ' END
            + N'CASE WHEN M' + CAST(@ColumnOrder AS nvarchar(10)) + N' = 1 THEN N''' + REPLACE(@Item, N'''', N'''''') + N''' ELSE N'''' END';
    END

    UPDATE SQLLocator.ScriptObject SET SetExpression = CASE WHEN @Set = N'' THEN NULL ELSE @Set END WHERE DBObjectID = @DBObjectID;
END
