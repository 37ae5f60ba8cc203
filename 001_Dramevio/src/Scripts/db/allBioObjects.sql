-- Biography list: tables, views, procedures and functions as owner.name (SQL Server 2000).
SELECT USER_NAME(o.uid) + '.' + o.name AS [Object]
FROM dbo.sysobjects o
WHERE o.xtype IN ('U', 'V', 'P', 'FN', 'IF', 'TF') AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0
ORDER BY o.name
