-- match: SELECT d.name FROM master.dbo.sysdatabases d WHERE d.name = @name
-- SQL-DMO replacement (Databases.Item): the database of that name, as the server spells it.
SELECT name FROM databases WHERE name = @name COLLATE NOCASE;
