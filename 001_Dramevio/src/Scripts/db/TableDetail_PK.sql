-- Foreign keys of other tables that point at one table's key (the caller puts the table name in).
SELECT pc.name AS [Primary Key Column], OBJECT_NAME(k.fkeyid) AS [Foreign Key Table], fc.name AS [Foreign Key Column]
FROM dbo.sysforeignkeys k
JOIN dbo.sysobjects t ON t.id = k.rkeyid
JOIN dbo.syscolumns pc ON pc.id = k.rkeyid AND pc.colid = k.rkey
JOIN dbo.syscolumns fc ON fc.id = k.fkeyid AND fc.colid = k.fkey
WHERE t.name = '?' AND t.xtype = 'U'
ORDER BY 2, k.keyno
