-- CachedObjects.sql: database objects with a plan in the cache (syscacheobjects).
SELECT q.db AS "Database", o.name AS "Object Name", q.obj_type AS "Object Type", q.cache_type AS "Cache Type",
  q.use_count AS "Use Count:int", (q.size_kb + 7) / 8 AS "Pages Used:int"
FROM query_stats q JOIN objects o ON o.id = q.object_id
WHERE q.obj_type IN ('Proc', 'Trigger', 'View', 'Check', 'Default', 'Rule')
ORDER BY q.use_count DESC;
