-- Table that holds the named key or check constraint.
SELECT t.name AS Host_Table
FROM dbo.sysobjects o
JOIN dbo.sysobjects t ON t.id = o.parent_obj
WHERE o.xtype IN ('PK', 'UQ', 'F', 'C') AND o.name = N'?'
