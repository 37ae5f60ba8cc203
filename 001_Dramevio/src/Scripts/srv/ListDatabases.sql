-- Every database on the server, by name.
SELECT name
FROM master.dbo.sysdatabases
ORDER BY name
