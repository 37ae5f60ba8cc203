-- Logins of the server; a SQL login without a password shows <Empty> in column 1.
SELECT name AS [Login Name],
    CASE WHEN isntname = 1 THEN 'Windows' WHEN password IS NULL THEN '<Empty>' ELSE '********' END AS [Password],
    CASE WHEN isntgroup = 1 THEN 'Windows Group' WHEN isntuser = 1 THEN 'Windows User' ELSE 'SQL Login' END AS [Login Type],
    dbname AS [Default Database],
    language AS [Language],
    createdate AS [Created],
    updatedate AS [Updated],
    sysadmin AS [Sysadmin]
FROM master.dbo.syslogins
ORDER BY name
