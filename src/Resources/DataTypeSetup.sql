-- DataTypeSetup: fills SQLLocator.DataType with the column types a search reads, 'T' text, 'N' number, 'D' date (no placeholders)
DECLARE @Type TABLE (TypeName nvarchar(128), SearchKind char(1));
INSERT INTO @Type (TypeName, SearchKind)
SELECT N'char', 'T' UNION ALL SELECT N'varchar', 'T' UNION ALL SELECT N'nchar', 'T' UNION ALL SELECT N'nvarchar', 'T'
UNION ALL SELECT N'text', 'T' UNION ALL SELECT N'ntext', 'T' UNION ALL SELECT N'sysname', 'T'
UNION ALL SELECT N'tinyint', 'N' UNION ALL SELECT N'smallint', 'N' UNION ALL SELECT N'int', 'N' UNION ALL SELECT N'bigint', 'N'
UNION ALL SELECT N'decimal', 'N' UNION ALL SELECT N'numeric', 'N' UNION ALL SELECT N'money', 'N' UNION ALL SELECT N'smallmoney', 'N'
UNION ALL SELECT N'float', 'N' UNION ALL SELECT N'real', 'N'
UNION ALL SELECT N'datetime', 'D' UNION ALL SELECT N'smalldatetime', 'D' UNION ALL SELECT N'date', 'D'
UNION ALL SELECT N'datetime2', 'D' UNION ALL SELECT N'datetimeoffset', 'D';
INSERT INTO SQLLocator.DataType (TypeName, SearchKind)
SELECT t.TypeName, t.SearchKind FROM @Type t
WHERE NOT EXISTS (SELECT 1 FROM SQLLocator.DataType d WHERE d.TypeName = t.TypeName);
