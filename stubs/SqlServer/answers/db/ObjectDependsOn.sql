-- ObjectDependsOn.sql: objects the object @p1 depends on and objects that depend on it (sysdepends).
WITH me AS (SELECT id FROM objects WHERE db = @db COLLATE NOCASE
             AND (name = @p1 COLLATE NOCASE OR schema || '.' || name = @p1 COLLATE NOCASE))
SELECT o.schema || '.' || o.name AS "Object Name",
  CASE o.type WHEN 'U' THEN 'user table' WHEN 'V' THEN 'view' WHEN 'P' THEN 'stored procedure'
    WHEN 'TR' THEN 'trigger' WHEN 'FN' THEN 'scalar function' WHEN 'IF' THEN 'inline function'
    WHEN 'TF' THEN 'table function' ELSE o.type END AS "Object Type"
FROM objects o
WHERE o.id IN (SELECT referenced_id FROM dependencies WHERE object_id IN (SELECT id FROM me))
   OR o.id IN (SELECT object_id FROM dependencies WHERE referenced_id IN (SELECT id FROM me))
ORDER BY o.name COLLATE NOCASE;
