-- BuildQueryForUpdate: writes the project's UPDATE script as ordered lines: one transaction that any error rolls back, per database a USE line, per stored row of a scripted object an UPDATE of its matched cells by key, the new value left as the token |{@NewValue@}|; objects without a key are named in a comment and left out (placeholder PROJECTID)
SET NOCOUNT ON;
DECLARE @ProjectID int; SET @ProjectID = <<PROJECTID>>;
DECLARE @Start nvarchar(20), @Stop nvarchar(20), @CrLf nvarchar(2);
SET @Start = N'STARTMÏLËÐ';
SET @Stop = N'STOPMÏLËÐ';
SET @CrLf = NCHAR(13) + NCHAR(10);
DECLARE @Line int, @Seq int, @DBObjectID int, @DatabaseName nvarchar(128), @LastDatabase nvarchar(128), @Statement nvarchar(600);
DECLARE @DataTable nvarchar(300), @Where nvarchar(max), @Set nvarchar(max), @sql nvarchar(max);

DELETE FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'UPDATE';

SELECT ROW_NUMBER() OVER (ORDER BY o.DatabaseName, o.OwnerName, o.ObjectName) AS Seq, o.DBObjectID, o.DatabaseName,
    QUOTENAME(o.OwnerName) + N'.' + QUOTENAME(o.ObjectName) AS ObjectName,
    QUOTENAME(N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(10))) + N'.' + QUOTENAME(o.DataTableName) AS DataTable,
    s.WhereExpression, s.SetExpression
INTO #ScriptObject
FROM SQLLocator.ScriptObject s JOIN SQLLocator.DBObject o ON o.DBObjectID = s.DBObjectID
WHERE s.ProjectID = @ProjectID;

INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
SELECT @ProjectID, N'UPDATE', Seq, N'-- ' + QUOTENAME(DatabaseName) + N'.' + ObjectName + N' has no primary key or unique index and is left out.' + @CrLf
FROM #ScriptObject WHERE WhereExpression IS NULL;
SELECT @Line = ISNULL(MAX(LineNumber), 0) FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'UPDATE';

IF EXISTS (SELECT 1 FROM #ScriptObject WHERE WhereExpression IS NOT NULL AND SetExpression IS NOT NULL)
BEGIN
    INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
    VALUES (@ProjectID, N'UPDATE', @Line + 1, N'-- Any error rolls back every change of this script.' + @CrLf + N'SET XACT_ABORT ON;' + @CrLf
        + N'BEGIN TRANSACTION;' + @CrLf);
    SET @Line = @Line + 1;
END

SET @Seq = 0;
WHILE 1 = 1
BEGIN
    SET @DBObjectID = NULL;
    SELECT TOP 1 @Seq = Seq, @DBObjectID = DBObjectID, @DatabaseName = DatabaseName, @Statement = N'UPDATE ' + ObjectName,
        @DataTable = DataTable, @Where = WhereExpression, @Set = SetExpression
    FROM #ScriptObject WHERE WhereExpression IS NOT NULL AND SetExpression IS NOT NULL AND Seq > @Seq ORDER BY Seq;
    IF @DBObjectID IS NULL
    BEGIN
        IF @LastDatabase IS NOT NULL
            INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
            VALUES (@ProjectID, N'UPDATE', @Line + 1, @CrLf + N'COMMIT TRANSACTION;' + @CrLf);
        BREAK;
    END

    IF @LastDatabase IS NULL OR @LastDatabase <> @DatabaseName
    BEGIN
        SET @Line = @Line + 1;
        INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
        VALUES (@ProjectID, N'UPDATE', @Line, @CrLf + N'USE ' + QUOTENAME(@DatabaseName) + N';' + @CrLf);
        SET @LastDatabase = @DatabaseName;
    END

    -- three lines a row: UPDATE [owner].[object] / SET <matched cells> (the line with the token) / WHERE <key>;
    SET @sql = N'SELECT ROW_NUMBER() OVER (ORDER BY RowNumber) AS RowSeq, ' + @Set + N' AS SetList, ' + @Where + N' AS KeyCondition
INTO #ScriptRow FROM ' + @DataTable + N';
DELETE FROM #ScriptRow WHERE SetList = N'''';
INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
SELECT @ProjectID, N''UPDATE'', @Line + 3 * RowSeq - 2, @Statement + @CrLf FROM #ScriptRow;
INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
SELECT @ProjectID, N''UPDATE'', @Line + 3 * RowSeq - 1, N''SET '' + SUBSTRING(SetList, 3, 2147483647) + @CrLf FROM #ScriptRow;
INSERT INTO SQLLocator.ScriptLine (ProjectID, ScriptType, LineNumber, LineText)
SELECT @ProjectID, N''UPDATE'', @Line + 3 * RowSeq, N''WHERE '' + KeyCondition + N'';'' + @CrLf FROM #ScriptRow;
DROP TABLE #ScriptRow;';
    EXEC sp_executesql @sql, N'@ProjectID int, @Line int, @Statement nvarchar(600), @Start nvarchar(20), @Stop nvarchar(20), @CrLf nvarchar(2)',
        @ProjectID = @ProjectID, @Line = @Line, @Statement = @Statement, @Start = @Start, @Stop = @Stop, @CrLf = @CrLf;
    SELECT @Line = MAX(LineNumber) FROM SQLLocator.ScriptLine WHERE ProjectID = @ProjectID AND ScriptType = N'UPDATE';
END

DROP TABLE #ScriptObject;
