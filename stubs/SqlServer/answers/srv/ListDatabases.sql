-- ListDatabases.sql: master.dbo.sysdatabases ordered by name (case-insensitive, as SQL Server's default collation).
SELECT name FROM databases ORDER BY name COLLATE NOCASE;
