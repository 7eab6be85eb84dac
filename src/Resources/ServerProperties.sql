-- ServerProperties: the server's default data and log directories, or its drives' free space in GB (placeholder <<QUERYTYPE>>)
DECLARE @QueryType nvarchar(100);
SET @QueryType = <<QUERYTYPE>>;

-- DatabaseFileLocation: one row, the directories of master's data file and log file (no file name, no trailing separator).
IF @QueryType = N'DatabaseFileLocation'
BEGIN
    DECLARE @DataFile nvarchar(260), @LogFile nvarchar(260), @Position int, @Last int;
    SELECT TOP 1 @DataFile = physical_name FROM sys.master_files WHERE database_id = 1 AND type = 0 ORDER BY file_id;
    SELECT TOP 1 @LogFile = physical_name FROM sys.master_files WHERE database_id = 1 AND type = 1 ORDER BY file_id;

    -- Each path is cut at its last \ or /.
    SET @Last = 0;
    SET @Position = 1;
    WHILE @Position <= LEN(@DataFile)
    BEGIN
        IF SUBSTRING(@DataFile, @Position, 1) IN (N'\', N'/') SET @Last = @Position;
        SET @Position = @Position + 1;
    END
    IF @Last > 1 SET @DataFile = LEFT(@DataFile, @Last - 1);

    SET @Last = 0;
    SET @Position = 1;
    WHILE @Position <= LEN(@LogFile)
    BEGIN
        IF SUBSTRING(@LogFile, @Position, 1) IN (N'\', N'/') SET @Last = @Position;
        SET @Position = @Position + 1;
    END
    IF @Last > 1 SET @LogFile = LEFT(@LogFile, @Last - 1);

    SELECT ISNULL(@DataFile, N'') AS DataDirectory, ISNULL(@LogFile, N'') AS LogDirectory;
END

-- FreeDriveSpace: one row a drive, its letter and free GB; no row when the drives can't be read.
IF @QueryType = N'FreeDriveSpace'
BEGIN
    DECLARE @Drive TABLE (Drive nvarchar(10), MBFree int);
    BEGIN TRY
        INSERT INTO @Drive (Drive, MBFree) EXEC master.dbo.xp_fixeddrives;
    END TRY
    BEGIN CATCH
        DELETE FROM @Drive;
    END CATCH
    SELECT Drive, CAST(MBFree / 1024.0 AS decimal(18, 2)) AS GBFree
    FROM @Drive
    WHERE Drive IS NOT NULL AND MBFree IS NOT NULL
    ORDER BY Drive;
END
