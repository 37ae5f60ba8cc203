-- Source text of the named trigger.
SELECT m.text
FROM dbo.syscomments m
JOIN dbo.sysobjects o ON o.id = m.id
WHERE o.xtype = 'TR' AND o.name = N'?'
ORDER BY m.colid
