-- The named default: its name, then the table and column of a default constraint, or for a
-- default made with CREATE DEFAULT its own name twice (it is scripted as an object of its own).
SELECT d.name AS Default_Name,
  CASE WHEN d.parent_obj = 0 THEN d.name ELSE t.name END AS Host,
  CASE WHEN d.parent_obj = 0 THEN d.name ELSE c.name END AS Column_Name
FROM dbo.sysobjects d
LEFT JOIN dbo.sysobjects t ON t.id = d.parent_obj
LEFT JOIN dbo.syscolumns c ON c.id = d.parent_obj AND c.cdefault = d.id
WHERE d.xtype = 'D' AND d.name = N'?'
