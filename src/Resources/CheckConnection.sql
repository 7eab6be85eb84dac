-- CheckConnection: one row of login name, edition, language ID, language name, product version, product level (no placeholders)
SELECT SUSER_SNAME(), CAST(SERVERPROPERTY('Edition') AS nvarchar(128)), @@LANGID, @@LANGUAGE, CAST(SERVERPROPERTY('ProductVersion') AS nvarchar(128)), CAST(SERVERPROPERTY('ProductLevel') AS nvarchar(128))
