-- Constraints of every user table: primary and foreign keys, unique, check and default constraints.
SELECT OBJECT_NAME(c.parent_obj) AS [Table], c.name AS [Constraint],
    CASE c.xtype WHEN 'PK' THEN 'Primary Key' WHEN 'F' THEN 'Foreign Key' WHEN 'UQ' THEN 'Unique Constraint'
        WHEN 'C' THEN 'Check Constraint' WHEN 'D' THEN 'Default' END AS [Constraint Type],
    CASE WHEN c.xtype = 'F' THEN (SELECT TOP 1 OBJECT_NAME(k.rkeyid) FROM dbo.sysforeignkeys k WHERE k.constid = c.id) END AS [References],
    (SELECT TOP 1 CONVERT(nvarchar(4000), m.text) FROM dbo.syscomments m WHERE m.id = c.id ORDER BY m.colid) AS [Definition]
FROM dbo.sysobjects c
JOIN dbo.sysobjects t ON t.id = c.parent_obj
WHERE c.xtype IN ('PK', 'F', 'UQ', 'C', 'D') AND t.xtype = 'U' AND OBJECTPROPERTY(t.id, 'IsMSShipped') = 0
ORDER BY 1, 3, 2
