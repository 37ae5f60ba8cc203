-- match: SELECT USER_NAME(p.uid) AS grantee, p.action, p.protecttype FROM dbo.sysprotects p WHERE p.id = @id ORDER BY USER_NAME(p.uid), p.protecttype, p.action
-- SQL-DMO replacement: sysprotects rows of an object (action 26 REFERENCES, 193 SELECT, 195 INSERT,
-- 196 DELETE, 197 UPDATE, 224 EXECUTE; protecttype 204 grant with grant option, 205 grant, 206 deny).
SELECT grantee,
  CASE permission WHEN 'REFERENCES' THEN 26 WHEN 'SELECT' THEN 193 WHEN 'INSERT' THEN 195 WHEN 'DELETE' THEN 196
    WHEN 'UPDATE' THEN 197 WHEN 'EXECUTE' THEN 224 END AS "action:int",
  CASE state WHEN 'W' THEN 204 WHEN 'G' THEN 205 ELSE 206 END AS "protecttype:int"
FROM permissions
WHERE object_id = @id
ORDER BY grantee COLLATE NOCASE, 3, 2;
