-- match: SELECT u.name FROM [?].dbo.sysusers u JOIN master.dbo.syslogins l ON l.sid = u.sid WHERE l.name = @name
-- SMO replacement (stubs/Replacements/Smo.vb), Login.EnumDatabaseMappings: the user of the login
-- @name in the database @p1 (users joined to logins by sid; roles and guest have no login).
SELECT name
FROM database_users
WHERE db = @p1 COLLATE NOCASE AND login = @name COLLATE NOCASE AND type <> 'R'
ORDER BY name;
