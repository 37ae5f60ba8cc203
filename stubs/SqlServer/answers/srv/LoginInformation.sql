-- LoginInformation.sql: syslogins; a SQL login without a password shows <Empty> in column 1.
SELECT name AS "Login Name",
  CASE WHEN type IN ('U', 'G') THEN 'Windows' WHEN password IS NULL THEN '<Empty>' ELSE '********' END AS "Password",
  CASE type WHEN 'G' THEN 'Windows Group' WHEN 'U' THEN 'Windows User' ELSE 'SQL Login' END AS "Login Type",
  default_db AS "Default Database", language AS "Language",
  create_date AS "Created:datetime", modify_date AS "Updated:datetime",
  (SELECT count(*) FROM server_role_members m WHERE m.login = l.name AND m.role = 'sysadmin') AS "Sysadmin:int"
FROM logins l
ORDER BY name COLLATE NOCASE;
