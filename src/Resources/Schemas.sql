-- Schemas: makes the repository tables of schema SQLLocator in the current database, where missing (no placeholders)

-- == section: core ==
IF OBJECT_ID(N'SQLLocator.RepositorySetting') IS NULL
    CREATE TABLE SQLLocator.RepositorySetting (SettingName nvarchar(128) NOT NULL PRIMARY KEY, SettingValue nvarchar(4000) NULL);
IF OBJECT_ID(N'SQLLocator.DataType') IS NULL
    CREATE TABLE SQLLocator.DataType (TypeName nvarchar(128) NOT NULL PRIMARY KEY, SearchKind char(1) NOT NULL);
IF OBJECT_ID(N'SQLLocator.NoiseWord') IS NULL
    CREATE TABLE SQLLocator.NoiseWord (NoiseWord nvarchar(100) NOT NULL PRIMARY KEY);
IF OBJECT_ID(N'SQLLocator.WordEnding') IS NULL
    CREATE TABLE SQLLocator.WordEnding (WordEnding nvarchar(100) NOT NULL PRIMARY KEY);
IF OBJECT_ID(N'SQLLocator.CharacterMap') IS NULL
    CREATE TABLE SQLLocator.CharacterMap (CharacterName nvarchar(100) NOT NULL PRIMARY KEY, Character1Ascii int NOT NULL, Character2Ascii int NULL);
IF OBJECT_ID(N'SQLLocator.Project') IS NULL
    CREATE TABLE SQLLocator.Project (ProjectID int IDENTITY(1,1) NOT NULL PRIMARY KEY, ProjectName nvarchar(255) NOT NULL DEFAULT N'',
        ProjectDesc nvarchar(4000) NULL, OwnerName nvarchar(128) NOT NULL DEFAULT SUSER_SNAME(),
        CreatedDate datetime NOT NULL DEFAULT GETDATE(), LastRanDate datetime NULL);
IF OBJECT_ID(N'SQLLocator.ProjectSharing') IS NULL
    CREATE TABLE SQLLocator.ProjectSharing (ProjectID int NOT NULL, UserName nvarchar(128) NOT NULL);
IF OBJECT_ID(N'SQLLocator.ProjectConfiguration') IS NULL
    CREATE TABLE SQLLocator.ProjectConfiguration (ProjectID int NOT NULL, SettingName nvarchar(128) NOT NULL, SettingValue1 nvarchar(4000) NULL,
        SettingValue2 nvarchar(4000) NULL, SettingDateValue1 datetime NULL, SettingDateValue2 datetime NULL);
IF OBJECT_ID(N'SQLLocator.ProjectDatabase') IS NULL
    CREATE TABLE SQLLocator.ProjectDatabase (ProjectID int NOT NULL, DatabaseName nvarchar(128) NOT NULL);
IF OBJECT_ID(N'SQLLocator.ProjectDatabaseSpecifiedTable') IS NULL
    CREATE TABLE SQLLocator.ProjectDatabaseSpecifiedTable (ProjectID int NOT NULL, DatabaseName nvarchar(128) NOT NULL, ObjectID int NULL,
        ObjectType nvarchar(10) NOT NULL, OwnerName nvarchar(128) NOT NULL, TableName nvarchar(128) NOT NULL);
IF OBJECT_ID(N'SQLLocator.Suggestion') IS NULL
    CREATE TABLE SQLLocator.Suggestion (Suggestion nvarchar(20) NOT NULL PRIMARY KEY);
IF OBJECT_ID(N'SQLLocator.SuggestionBuild') IS NULL
    CREATE TABLE SQLLocator.SuggestionBuild (DatabaseName nvarchar(128) NOT NULL, SuggestionCount int NULL, TableCount int NULL,
        StartDate datetime NULL, EndDate datetime NULL);
-- == end section: core ==

-- == section: search ==
IF OBJECT_ID(N'SQLLocator.ProjectSearchClause') IS NULL
    CREATE TABLE SQLLocator.ProjectSearchClause (ProjectID int NOT NULL PRIMARY KEY, SearchKind char(1) NOT NULL,
        TextMode nvarchar(20) NULL, SearchText nvarchar(4000) NULL, CaseInsensitive int NOT NULL DEFAULT 1,
        NumberFrom decimal(38,10) NULL, NumberTo decimal(38,10) NULL, DateFrom datetime NULL, DateTo datetime NULL,
        DateFilter int NOT NULL DEFAULT 0, DateFilterFrom datetime NULL, DateFilterTo datetime NULL,
        IncludeTables int NOT NULL DEFAULT 1, IncludeViews int NOT NULL DEFAULT 0);
IF OBJECT_ID(N'SQLLocator.ProjectSearchWord') IS NULL
    CREATE TABLE SQLLocator.ProjectSearchWord (ProjectID int NOT NULL, WordNumber int NOT NULL, Word nvarchar(4000) NOT NULL,
        PRIMARY KEY (ProjectID, WordNumber));
IF OBJECT_ID(N'SQLLocator.DBObject') IS NULL
    CREATE TABLE SQLLocator.DBObject (DBObjectID int IDENTITY(1,1) NOT NULL PRIMARY KEY, ProjectID int NOT NULL,
        DatabaseName nvarchar(128) NOT NULL, OwnerName nvarchar(128) NOT NULL, ObjectName nvarchar(128) NOT NULL,
        ObjectType nvarchar(10) NOT NULL, SourceObjectID int NULL, RowsCount bigint NULL,
        SearchTextInd int NOT NULL DEFAULT 0, SearchNumericRangeInd int NOT NULL DEFAULT 0, SearchDateRangeInd int NOT NULL DEFAULT 0,
        WhereClause nvarchar(max) NULL, ExistenceQuery nvarchar(max) NULL, CountQuery nvarchar(max) NULL, DataQuery nvarchar(max) NULL,
        FoundInd int NULL, FoundCount int NULL, RetrievedRowCount int NULL, DataTableName nvarchar(128) NULL,
        CheckExistStart datetime NULL, CheckExistEnd datetime NULL, GetRowCountsStart datetime NULL, GetRowCountsEnd datetime NULL,
        GetDataStart datetime NULL, GetDataEnd datetime NULL);
IF OBJECT_ID(N'SQLLocator.DBObjectColumn') IS NULL
    CREATE TABLE SQLLocator.DBObjectColumn (DBObjectID int NOT NULL, ColumnOrder int NOT NULL, ColumnName nvarchar(128) NOT NULL,
        TypeName nvarchar(128) NOT NULL, TypeDeclaration nvarchar(200) NOT NULL, IsNullable int NOT NULL DEFAULT 1,
        SearchKind char(1) NULL, IsSearched int NOT NULL DEFAULT 0, IsDateFilter int NOT NULL DEFAULT 0, IsUniqueKey int NOT NULL DEFAULT 0,
        StoredColumnName nvarchar(128) NOT NULL, MatchColumnName nvarchar(128) NOT NULL, ColumnExpression nvarchar(400) NULL,
        MatchCondition nvarchar(max) NULL, MatchExpression nvarchar(max) NULL, PRIMARY KEY (DBObjectID, ColumnOrder));
IF OBJECT_ID(N'SQLLocator.DBObjectIndexColumn') IS NULL
    CREATE TABLE SQLLocator.DBObjectIndexColumn (DBObjectID int NOT NULL, IndexName nvarchar(128) NOT NULL, IsPrimaryKey int NOT NULL,
        KeyOrdinal int NOT NULL, ColumnOrder int NOT NULL, ColumnName nvarchar(128) NOT NULL, PRIMARY KEY (DBObjectID, IndexName, KeyOrdinal));
IF OBJECT_ID(N'SQLLocator.ExecutionEstimate') IS NULL
    CREATE TABLE SQLLocator.ExecutionEstimate (DatabaseName nvarchar(128) NOT NULL, OwnerName nvarchar(128) NOT NULL,
        ObjectName nvarchar(128) NOT NULL, SearchTextInd int NOT NULL, SearchNumericRangeInd int NOT NULL, SearchDateRangeInd int NOT NULL,
        StageName nvarchar(50) NOT NULL, DurationSeconds int NOT NULL, RecordedDate datetime NOT NULL DEFAULT GETDATE());
-- == end section: search ==

-- == section: output ==
-- ScriptObject: per found object with stored rows (PopulatePKWhereColumnList, PopulatePKCaseColumnList), the key used
-- (NULL: no primary key or unique index, the object is left out of the scripts) and two expressions over its stored-rows
-- table: WhereExpression gives a row's key condition, SetExpression the SET list of its matched cells (UPDATE).
IF OBJECT_ID(N'SQLLocator.ScriptObject') IS NULL
    CREATE TABLE SQLLocator.ScriptObject (DBObjectID int NOT NULL PRIMARY KEY, ProjectID int NOT NULL, KeyIndexName nvarchar(128) NULL,
        WhereExpression nvarchar(max) NULL, SetExpression nvarchar(max) NULL);
-- ScriptLine: the built SELECT/UPDATE/DELETE scripts (BuildQueryFor*), one line each with its own CR+LF, read by RunQueryFor*.
IF OBJECT_ID(N'SQLLocator.ScriptLine') IS NULL
    CREATE TABLE SQLLocator.ScriptLine (ProjectID int NOT NULL, ScriptType nvarchar(10) NOT NULL, LineNumber int NOT NULL,
        LineText nvarchar(max) NOT NULL, PRIMARY KEY (ProjectID, ScriptType, LineNumber));
-- == end section: output ==
