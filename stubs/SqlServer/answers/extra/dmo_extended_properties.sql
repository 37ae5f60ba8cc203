-- match: SELECT CAST(NULL AS sysname) AS column_name, p.name, CAST(p.value AS nvarchar(4000)) AS value FROM ::fn_listextendedproperty(NULL, N'user', @owner, @kind, @name, NULL, NULL) p
-- match: SELECT CAST(NULL AS sysname) AS column_name, p.name, CAST(p.value AS nvarchar(4000)) AS value FROM ::fn_listextendedproperty(NULL, N'user', @owner, @kind, @name, NULL, NULL) p UNION ALL SELECT p.objname, p.name, CAST(p.value AS nvarchar(4000)) FROM ::fn_listextendedproperty(NULL, N'user', @owner, @kind, @name, N'column', NULL) p
-- SQL-DMO replacement: extended properties of an object (column_name NULL) and of its columns.
SELECT CASE WHEN e.minor_id = 0 THEN NULL ELSE c.name END AS "column_name:nvarchar", e.name, e.value
FROM extended_properties e
JOIN objects o ON o.id = e.object_id
LEFT JOIN columns c ON c.object_id = o.id AND c.column_id = e.minor_id
WHERE o.db = @db COLLATE NOCASE AND o.schema = @owner COLLATE NOCASE AND o.name = @name COLLATE NOCASE
  AND (e.minor_id = 0 OR @kind IN ('table', 'view'))
ORDER BY e.minor_id;
