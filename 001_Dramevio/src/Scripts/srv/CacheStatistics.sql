-- Buffer and procedure cache counters (sysperfinfo).
SELECT RTRIM(object_name) AS [Object], RTRIM(counter_name) AS [Counter], RTRIM(instance_name) AS [Instance],
    cntr_value AS [Value]
FROM master.dbo.sysperfinfo
WHERE object_name LIKE '%Buffer Manager%' OR object_name LIKE '%Cache Manager%'
ORDER BY object_name, counter_name, instance_name
