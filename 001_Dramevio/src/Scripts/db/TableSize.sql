-- Rows and space of the named table in MB, as sp_spaceused counts them (8 KB pages in sysindexes).
SELECT MAX(CASE WHEN i.indid < 2 THEN i.rows END) AS Number_of_Rows,
  CAST(SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.reserved ELSE 0 END) * 8 / 1024.0 AS decimal(18, 2)) AS Reserved_MB,
  CAST(SUM(CASE WHEN i.indid IN (0, 1) THEN i.dpages WHEN i.indid = 255 THEN i.used ELSE 0 END) * 8 / 1024.0 AS decimal(18, 2)) AS Data_MB,
  CAST((SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.used ELSE 0 END)
    - SUM(CASE WHEN i.indid IN (0, 1) THEN i.dpages WHEN i.indid = 255 THEN i.used ELSE 0 END)) * 8 / 1024.0 AS decimal(18, 2)) AS Index_Size_MB,
  CAST((SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.reserved ELSE 0 END)
    - SUM(CASE WHEN i.indid IN (0, 1, 255) THEN i.used ELSE 0 END)) * 8 / 1024.0 AS decimal(18, 2)) AS Unused_MB
FROM dbo.sysindexes i
WHERE i.id = OBJECT_ID(N'?')
