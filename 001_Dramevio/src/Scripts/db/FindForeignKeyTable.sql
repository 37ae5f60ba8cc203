-- Tables holding a foreign key that references the table (owner.name given).
SELECT DISTINCT USER_NAME(o.uid) + '.' + o.name AS [Foreign Key Table]
FROM dbo.sysforeignkeys f
JOIN dbo.sysobjects o ON o.id = f.fkeyid
WHERE f.rkeyid = OBJECT_ID(N'?')
