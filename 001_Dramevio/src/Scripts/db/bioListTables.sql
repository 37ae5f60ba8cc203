-- Biography list: user tables as owner.name (SQL Server 2000 system tables).
SELECT USER_NAME(o.uid) + '.' + o.name AS [Object]
FROM dbo.sysobjects o
WHERE o.xtype = 'U' AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0
ORDER BY o.name
