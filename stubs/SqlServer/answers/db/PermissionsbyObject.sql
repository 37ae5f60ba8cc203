-- PermissionsbyObject.sql (2000: sysprotects) and 05-PermissionsbyObject.sql (2005: sysprotects, owner = schema): per object and grantee, 1 = granted, 0 = denied, NULL = not set.
SELECT o.schema || '.' || o.name AS "Object", p.grantee AS "User",
  CASE WHEN sum(p.permission = 'SELECT' AND p.state = 'D') > 0 THEN 0 WHEN sum(p.permission = 'SELECT') > 0 THEN 1 END AS "Select:int",
  CASE WHEN sum(p.permission = 'INSERT' AND p.state = 'D') > 0 THEN 0 WHEN sum(p.permission = 'INSERT') > 0 THEN 1 END AS "Insert:int",
  CASE WHEN sum(p.permission = 'UPDATE' AND p.state = 'D') > 0 THEN 0 WHEN sum(p.permission = 'UPDATE') > 0 THEN 1 END AS "Update:int",
  CASE WHEN sum(p.permission = 'DELETE' AND p.state = 'D') > 0 THEN 0 WHEN sum(p.permission = 'DELETE') > 0 THEN 1 END AS "Delete:int",
  CASE WHEN sum(p.permission = 'EXECUTE' AND p.state = 'D') > 0 THEN 0 WHEN sum(p.permission = 'EXECUTE') > 0 THEN 1 END AS "Execute:int",
  CASE WHEN sum(p.permission = 'REFERENCES' AND p.state = 'D') > 0 THEN 0 WHEN sum(p.permission = 'REFERENCES') > 0 THEN 1 END AS "References:int"
FROM permissions p JOIN objects o ON o.id = p.object_id
WHERE o.db = @db COLLATE NOCASE AND o.type IN ('U', 'V', 'P', 'FN', 'IF', 'TF')
GROUP BY o.id, p.grantee
ORDER BY 1, 2;
