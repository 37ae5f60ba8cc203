-- Biography list: views as owner.name (SQL Server 2000 and 2005).
SELECT USER_NAME(o.uid) + '.' + o.name AS [Object]
FROM dbo.sysobjects o
WHERE o.xtype = 'V' AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0
ORDER BY o.name
