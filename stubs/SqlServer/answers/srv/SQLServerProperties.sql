-- SQLServerProperties.sql: sp_configure.
SELECT name AS "name", minimum AS "minimum:int", maximum AS "maximum:int", config_value AS "config_value:int",
  run_value AS "run_value:int"
FROM configurations ORDER BY name;
