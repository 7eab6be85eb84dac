-- CreateDatabase: creates a database with one data file and one log file, sizes in MB (placeholders <<DATABASENAME>>, <<DATAFILEPATH>>, <<DATAFILESIZE>>, <<LOGFILEPATH>>, <<LOGFILESIZE>>)
DECLARE @DatabaseName nvarchar(128);
SET @DatabaseName = <<DATABASENAME>>;
DECLARE @DataFilePath nvarchar(260);
SET @DataFilePath = <<DATAFILEPATH>>;
DECLARE @DataFileSize int;
SET @DataFileSize = <<DATAFILESIZE>>;
DECLARE @LogFilePath nvarchar(260);
SET @LogFilePath = <<LOGFILEPATH>>;
DECLARE @LogFileSize int;
SET @LogFileSize = <<LOGFILESIZE>>;
DECLARE @sql nvarchar(max);

-- The paths are directories; the file names are <name>.mdf and <name>_log.ldf.
IF RIGHT(@DataFilePath, 1) NOT IN (N'\', N'/') SET @DataFilePath = @DataFilePath + N'\';
IF RIGHT(@LogFilePath, 1) NOT IN (N'\', N'/') SET @LogFilePath = @LogFilePath + N'\';
SET @DataFilePath = @DataFilePath + @DatabaseName + N'.mdf';
SET @LogFilePath = @LogFilePath + @DatabaseName + N'_log.ldf';

SET @sql = N'CREATE DATABASE ' + QUOTENAME(@DatabaseName)
    + N' ON PRIMARY (NAME = ' + QUOTENAME(@DatabaseName) + N', FILENAME = N''' + REPLACE(@DataFilePath, N'''', N'''''')
    + N''', SIZE = ' + CAST(@DataFileSize AS nvarchar(10)) + N'MB)'
    + N' LOG ON (NAME = ' + QUOTENAME(@DatabaseName + N'_log') + N', FILENAME = N''' + REPLACE(@LogFilePath, N'''', N'''''')
    + N''', SIZE = ' + CAST(@LogFileSize AS nvarchar(10)) + N'MB)';
EXEC (@sql);
