-- BuildQueryForSelect: writes the project's SELECT script as ordered lines: per database a USE line, per scripted object one SELECT of its stored rows by key; objects without a key are named in a comment and left out (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
DECLARE @Start nvarchar(20), @Stop nvarchar(20), @CrLf nvarchar(2);
SET @Start = N'STARTMÏLËÐ';
SET @Stop = N'STOPMÏLËÐ';
SET @CrLf = NCHAR(13) + NCHAR(10);
DECLARE @Line int, @Seq int, @DBObjectID int, @DatabaseName nvarchar(128), @LastDatabase nvarchar(128), @Statement nvarchar(600);
DECLARE @DataTable nvarchar(300), @Where nvarchar(max), @sql nvarchar(max);

DELETE FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'SELECT';

SELECT ROW_NUMBER() OVER (ORDER BY o.DatabaseName, o.OwnerName, o.ObjectName) AS Seq, o.DBObjectID, o.DatabaseName,
    QUOTENAME(o.OwnerName) + N'.' + QUOTENAME(o.ObjectName) AS ObjectName,
    QUOTENAME(N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(10))) + N'.' + QUOTENAME(o.DataTableName) AS DataTable,
    s.WhereExpression
INTO #ScriptObject
FROM SQLLocator.ScriptObject s JOIN SQLLocator.DBObject o ON o.DBObjectID = s.DBObjectID
WHERE s.ProjectID = @ProjectID;

INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
SELECT @ProjectID, N'SELECT', Seq, N'-- ' + QUOTENAME(DatabaseName) + N'.' + ObjectName + N' has no primary key or unique index and is left out.' + @CrLf
FROM #ScriptObject WHERE WhereExpression IS NULL;
SELECT @Line = ISNULL(MAX(LineNumber), 0) FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'SELECT';

SET @Seq = 0;
WHILE 1 = 1
BEGIN
    SET @DBObjectID = NULL;
    SELECT TOP 1 @Seq = Seq, @DBObjectID = DBObjectID, @DatabaseName = DatabaseName, @Statement = N'SELECT * FROM ' + ObjectName,
        @DataTable = DataTable, @Where = WhereExpression
    FROM #ScriptObject WHERE WhereExpression IS NOT NULL AND Seq > @Seq ORDER BY Seq;
    IF @DBObjectID IS NULL BREAK;

    IF @LastDatabase IS NULL OR @LastDatabase <> @DatabaseName
    BEGIN
        SET @Line = @Line + 1;
        INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
        VALUES (@ProjectID, N'SELECT', @Line, @CrLf + N'USE ' + QUOTENAME(@DatabaseName) + @CrLf);
        SET @LastDatabase = @DatabaseName;
    END
    SET @Line = @Line + 1;
    INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
    VALUES (@ProjectID, N'SELECT', @Line, @CrLf + @Statement + @CrLf);

    -- WHERE (key of row 1) / OR (key of row 2) ...
    SET @sql = N'SELECT ROW_NUMBER() OVER (ORDER BY RowNumber) AS RowSeq, ' + @Where + N' AS KeyCondition INTO #ScriptRow FROM ' + @DataTable + N';
INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
SELECT @ProjectID, N''SELECT'', @Line + RowSeq, CASE WHEN RowSeq = 1 THEN N''WHERE ('' ELSE N''   OR ('' END + KeyCondition + N'')'' + @CrLf
FROM #ScriptRow;
DROP TABLE #ScriptRow;';
    EXEC sp_executesql @sql, N'@ProjectID int, @Line int, @Start nvarchar(20), @Stop nvarchar(20), @CrLf nvarchar(2)',
        @ProjectID = @ProjectID, @Line = @Line, @Start = @Start, @Stop = @Stop, @CrLf = @CrLf;
    SELECT @Line = MAX(LineNumber) FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'SELECT';
END

DROP TABLE #ScriptObject;
