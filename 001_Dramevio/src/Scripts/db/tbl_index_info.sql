-- Indexes of one table (the caller puts its name in): type, rows, fill factor and pages.
SELECT o.name AS [Table], i.name AS [Index Name],
    CASE WHEN i.indid = 1 THEN 'Clustered' ELSE 'Nonclustered' END
        + CASE WHEN INDEXPROPERTY(i.id, i.name, 'IsUnique') = 1 THEN ', Unique' ELSE '' END AS [Index Type],
    i.rowcnt AS [Indexed Rows], i.OrigFillFactor AS [Fill Factor], i.dpages AS [Number of Pages]
FROM dbo.sysindexes i
JOIN dbo.sysobjects o ON o.id = i.id
WHERE o.name = '?' AND o.xtype = 'U' AND i.indid BETWEEN 1 AND 254
    AND INDEXPROPERTY(i.id, i.name, 'IsStatistics') = 0 AND INDEXPROPERTY(i.id, i.name, 'IsHypothetical') = 0
ORDER BY i.indid
