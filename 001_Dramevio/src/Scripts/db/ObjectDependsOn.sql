-- Objects the object (owner.name given) depends on, and objects that depend on it (sysdepends).
SELECT USER_NAME(o.uid) + '.' + o.name AS [Object Name],
  CASE o.xtype WHEN 'U' THEN 'user table' WHEN 'V' THEN 'view' WHEN 'P' THEN 'stored procedure'
    WHEN 'TR' THEN 'trigger' WHEN 'FN' THEN 'scalar function' WHEN 'IF' THEN 'inline function'
    WHEN 'TF' THEN 'table function' ELSE o.xtype END AS [Object Type]
FROM dbo.sysobjects o
WHERE o.id IN (SELECT d.depid FROM dbo.sysdepends d WHERE d.id = OBJECT_ID(N'?'))
   OR o.id IN (SELECT d.id FROM dbo.sysdepends d WHERE d.depid = OBJECT_ID(N'?'))
ORDER BY o.name
