-- SchemaName: makes the schema SQLLocator that holds the repository in the current database (no placeholders)
IF SCHEMA_ID(N'SQLLocator') IS NULL
    EXEC (N'CREATE SCHEMA SQLLocator');
