-- match: SELECT name FROM master.dbo.sysdatabases WHERE HAS_DBACCESS(name) = 1 ORDER BY name
-- SMO replacement (stubs/Replacements/Smo.vb), the databases whose users Login.EnumDatabaseMappings
-- reads: online databases the connected login (@login) can use, as a sysadmin or through its own
-- user or guest; ordered by name as the server's case-insensitive collation does.
SELECT d.name
FROM databases d
WHERE d.state = 'ONLINE'
  AND (EXISTS (SELECT 1 FROM server_role_members r WHERE r.role = 'sysadmin' AND r.login = @login COLLATE NOCASE)
       OR EXISTS (SELECT 1 FROM database_users u WHERE u.db = d.name COLLATE NOCASE AND (u.login = @login COLLATE NOCASE OR u.name = 'guest')))
ORDER BY d.name COLLATE NOCASE;
