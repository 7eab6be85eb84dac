-- DatabaseProperties: one row a database, by name: name, state, access, read-only, tables, views, rows, size MB, created, collation (placeholders <<QUERYTYPE>>, <<DATABASENAME>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;

-- All databases when @DatabaseName is NULL. The counts stay NULL where a database is offline or not accessible.
IF @QueryType = N'DatabaseProperties'
BEGIN
    DECLARE @Database TABLE (DatabaseID int PRIMARY KEY, DatabaseName nvarchar(128), TablesCount int NULL, ViewsCount int NULL, RowsCount bigint NULL);
    DECLARE @Count TABLE (TablesCount int, ViewsCount int, RowsCount bigint);
    DECLARE @ID int, @Name nvarchar(128), @sql nvarchar(max);

    INSERT INTO @Database (DatabaseID, DatabaseName)
    SELECT database_id, name FROM sys.databases WHERE @DatabaseName IS NULL OR name = @DatabaseName;

    SET @ID = 0;
    WHILE 1 = 1
    BEGIN
        SET @Name = NULL;
        SELECT TOP 1 @ID = DatabaseID, @Name = DatabaseName FROM @Database WHERE DatabaseID > @ID ORDER BY DatabaseID;
        IF @Name IS NULL BREAK;
        IF EXISTS (SELECT 1 FROM sys.databases WHERE database_id = @ID AND state_desc = N'ONLINE') AND HAS_DBACCESS(@Name) = 1
        BEGIN
            DELETE FROM @Count;
            SET @sql = N'SELECT (SELECT COUNT(*) FROM ' + QUOTENAME(@Name) + N'.sys.tables),
                (SELECT COUNT(*) FROM ' + QUOTENAME(@Name) + N'.sys.views),
                (SELECT ISNULL(SUM(p.rows), 0) FROM ' + QUOTENAME(@Name) + N'.sys.partitions p
                    JOIN ' + QUOTENAME(@Name) + N'.sys.tables t ON t.object_id = p.object_id WHERE p.index_id IN (0, 1))';
            BEGIN TRY
                INSERT INTO @Count (TablesCount, ViewsCount, RowsCount) EXEC (@sql);
                UPDATE @Database SET TablesCount = (SELECT TOP 1 TablesCount FROM @Count), ViewsCount = (SELECT TOP 1 ViewsCount FROM @Count),
                    RowsCount = (SELECT TOP 1 RowsCount FROM @Count)
                WHERE DatabaseID = @ID;
            END TRY
            BEGIN CATCH
                DELETE FROM @Count;
            END CATCH
        END
    END

    SELECT d.name, d.state_desc, d.user_access_desc, d.is_read_only, x.TablesCount, x.ViewsCount, x.RowsCount,
        (SELECT CAST(SUM(CAST(f.size AS bigint)) * 8 / 1024.0 AS decimal(18, 2)) FROM sys.master_files f WHERE f.database_id = d.database_id) AS SizeMB,
        d.create_date, d.collation_name
    FROM sys.databases d
    JOIN @Database x ON x.DatabaseID = d.database_id
    ORDER BY d.name;
END
