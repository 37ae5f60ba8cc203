-- State and options of every database.
SELECT name AS [Database],
    CONVERT(varchar(20), DATABASEPROPERTYEX(name, 'Status')) AS [Status],
    CONVERT(varchar(20), DATABASEPROPERTYEX(name, 'Recovery')) AS [Recovery Model],
    CONVERT(varchar(20), DATABASEPROPERTYEX(name, 'Updateability')) AS [Updateability],
    CONVERT(varchar(20), DATABASEPROPERTYEX(name, 'UserAccess')) AS [User Access],
    cmptlevel AS [Compatibility Level],
    SUSER_SNAME(sid) AS [Owner]
FROM master.dbo.sysdatabases
ORDER BY name
