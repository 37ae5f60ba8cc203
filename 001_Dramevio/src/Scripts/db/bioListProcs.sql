-- Biography list: stored procedures as owner.name (SQL Server 2000 system tables).
SELECT USER_NAME(o.uid) + '.' + o.name AS [Object]
FROM dbo.sysobjects o
WHERE o.xtype = 'P' AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0 AND o.name NOT LIKE 'dt[_]%'
ORDER BY o.name
