-- CachedExecutionPlans.sql (2000: syscacheobjects) and 05-CachedExecutionPlans.sql (2005: dm_exec_cached_plans): compiled plans, most used first.
SELECT db AS "Database", cache_type AS "Cache Type", obj_type AS "Object Type", use_count AS "Use Count:int",
  size_kb AS "Size KB:int", sql_text AS "Query Text"
FROM query_stats WHERE cache_type = 'Compiled Plan'
ORDER BY use_count DESC;
