-- SQLServerAttributeSettings.sql: sp_server_info, from the server row and its version in force.
WITH v AS (SELECT s.*, sv.product_version, sv.version_text,
    rtrim(trim(substr(sv.version_text, 1, instr(sv.version_text, ' - ') - 1)), '0123456789 ') AS product
  FROM server s JOIN server_versions sv ON sv.major = s.major_version),
r(id, name, value) AS (
  SELECT 1, 'DBMS_NAME', product FROM v
  UNION ALL SELECT 2, 'DBMS_VER', trim(replace(substr(version_text, 1, instr(version_text, char(10)) - 1), char(9), ' ')) FROM v
  UNION ALL SELECT 10, 'OWNER_TERM', CASE WHEN major_version >= 9 THEN 'schema' ELSE 'owner' END FROM v
  UNION ALL SELECT 11, 'TABLE_TERM', 'table' FROM v
  UNION ALL SELECT 16, 'IDENTIFIER_CASE', CASE WHEN collation LIKE '%_CI_%' THEN 'MIXED' ELSE 'SENSITIVE' END FROM v
  UNION ALL SELECT 18, 'COLLATION_SEQ', 'collation=' || collation FROM v
  UNION ALL SELECT 101, 'QUALIFIER_TERM', 'database' FROM v
  UNION ALL SELECT 500, 'SYS_SPROC_VERSION', product_version FROM v)
SELECT id AS "attribute_id:int", name AS "attribute_name", value AS "attribute_value" FROM r ORDER BY id;
