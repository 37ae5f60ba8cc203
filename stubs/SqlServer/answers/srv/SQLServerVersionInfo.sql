-- SQLServerVersionInfo.sql: xp_msver, from the server row and its version in force.
WITH v AS (SELECT s.*, sv.product_version, sv.product_level, sv.version_text,
    trim(substr(sv.version_text, 1, instr(sv.version_text, ' - ') - 1)) AS product,
    CAST(substr(sv.product_version, 1, instr(sv.product_version, '.') - 1) AS INTEGER) AS major
  FROM server s JOIN server_versions sv ON sv.major = s.major_version),
r(idx, name, internal, chars) AS (
  SELECT 1, 'ProductName', NULL, rtrim(product, '0123456789 ') FROM v
  UNION ALL SELECT 2, 'ProductVersion', major * 65536, product_version FROM v
  UNION ALL SELECT 3, 'Language', 1033, 'English (United States)' FROM v WHERE language = 'us_english'
  UNION ALL SELECT 4, 'Platform', NULL, platform FROM v
  UNION ALL SELECT 5, 'Comments', NULL, platform FROM v
  UNION ALL SELECT 8, 'FileVersion', NULL, product_version || ' (' || product_level || ')' FROM v
  UNION ALL SELECT 13, 'OriginalFilename', NULL, 'SQLSERVR.EXE' FROM v
  UNION ALL SELECT 16, 'WindowsVersion', NULL, trim(substr(version_text, instr(version_text, ' on ') + 4)) FROM v
  UNION ALL SELECT 17, 'ProcessorCount', cpu_count, cpu_count FROM v
  UNION ALL SELECT 20, 'PhysicalMemory', physical_memory_mb, physical_memory_mb || ' (' || (physical_memory_mb * 1048576) || ')' FROM v)
SELECT idx AS "Index:int", name AS "Name", internal AS "Internal_Value:int", chars AS "Character_Value:nvarchar"
FROM r ORDER BY idx;
