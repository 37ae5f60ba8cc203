-- Table that holds the named index or unique constraint.
SELECT OBJECT_NAME(i.id) AS Host_Table
FROM dbo.sysindexes i
WHERE i.name = N'?' AND i.indid BETWEEN 1 AND 254
