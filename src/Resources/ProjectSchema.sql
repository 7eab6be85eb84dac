-- ProjectSchema: makes the schema SQLLocatorProject<ID> of a project that exists, or drops its views, tables and the schema once the project is gone (placeholder PROJECTID)
DECLARE @ProjectID int;
SET @ProjectID = <<PROJECTID>>;
DECLARE @SchemaName nvarchar(128), @ObjectName nvarchar(128), @sql nvarchar(4000);
SET @SchemaName = N'SQLLocatorProject' + CAST(@ProjectID AS nvarchar(20));

IF EXISTS (SELECT 1 FROM SQLLocator.Project WHERE ProjectID = @ProjectID)
BEGIN
    IF SCHEMA_ID(@SchemaName) IS NULL
    BEGIN
        SET @sql = N'CREATE SCHEMA ' + QUOTENAME(@SchemaName);
        EXEC (@sql);
    END
END
ELSE IF SCHEMA_ID(@SchemaName) IS NOT NULL
BEGIN
    WHILE 1 = 1
    BEGIN
        SET @ObjectName = NULL;
        SELECT TOP 1 @ObjectName = name FROM sys.views WHERE schema_id = SCHEMA_ID(@SchemaName) ORDER BY name;
        IF @ObjectName IS NULL BREAK;
        SET @sql = N'DROP VIEW ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@ObjectName);
        EXEC (@sql);
    END
    WHILE 1 = 1
    BEGIN
        SET @ObjectName = NULL;
        SELECT TOP 1 @ObjectName = name FROM sys.tables WHERE schema_id = SCHEMA_ID(@SchemaName) ORDER BY name;
        IF @ObjectName IS NULL BREAK;
        SET @sql = N'DROP TABLE ' + QUOTENAME(@SchemaName) + N'.' + QUOTENAME(@ObjectName);
        EXEC (@sql);
    END
    SET @sql = N'DROP SCHEMA ' + QUOTENAME(@SchemaName);
    EXEC (@sql);
END
