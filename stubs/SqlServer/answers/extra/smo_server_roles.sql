-- match: SELECT sysadmin, securityadmin, serveradmin, setupadmin, processadmin, diskadmin, dbcreator, bulkadmin FROM master.dbo.syslogins WHERE name = @name
-- SMO replacement (stubs/Replacements/Smo.vb), Login.ListMembers: the fixed server role flags of
-- master.dbo.syslogins for the login @name, 1 where it is a member of the role.
SELECT EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'sysadmin') AS "sysadmin:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'securityadmin') AS "securityadmin:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'serveradmin') AS "serveradmin:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'setupadmin') AS "setupadmin:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'processadmin') AS "processadmin:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'diskadmin') AS "diskadmin:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'dbcreator') AS "dbcreator:int",
       EXISTS (SELECT 1 FROM server_role_members r WHERE r.login = l.name COLLATE NOCASE AND r.role = 'bulkadmin') AS "bulkadmin:int"
FROM logins l
WHERE l.name = @name COLLATE NOCASE;
