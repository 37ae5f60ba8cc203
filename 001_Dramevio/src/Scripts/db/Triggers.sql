-- Triggers of the named table and the statements they fire on.
SELECT o.name AS Trigger_name,
  CASE OBJECTPROPERTY(o.id, 'ExecIsDeleteTrigger') WHEN 1 THEN 'Yes' ELSE 'No' END AS [For Delete],
  CASE OBJECTPROPERTY(o.id, 'ExecIsInsertTrigger') WHEN 1 THEN 'Yes' ELSE 'No' END AS [For Insert],
  CASE OBJECTPROPERTY(o.id, 'ExecIsUpdateTrigger') WHEN 1 THEN 'Yes' ELSE 'No' END AS [For Update]
FROM dbo.sysobjects o
WHERE o.xtype = 'TR' AND o.parent_obj = OBJECT_ID(N'?')
ORDER BY o.name
