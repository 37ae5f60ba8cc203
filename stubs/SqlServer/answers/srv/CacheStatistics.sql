-- CacheStatistics.sql: buffer and cache manager counters (sysperfinfo).
SELECT object_name AS "Object", counter_name AS "Counter", instance_name AS "Instance", cntr_value AS "Value:bigint"
FROM perf_counters
WHERE object_name LIKE '%Buffer Manager%' OR object_name LIKE '%Cache Manager%'
ORDER BY object_name, counter_name, instance_name;
