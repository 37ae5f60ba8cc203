-- Object permissions per user (SQL Server 2005: sysprotects, owner = schema): 1 = granted, 0 = denied, NULL = not set, from column 2 on.
SELECT SCHEMA_NAME(o.uid) + '.' + o.name AS [Object], USER_NAME(p.uid) AS [User],
    CASE WHEN SUM(CASE WHEN p.action = 193 AND p.protecttype = 206 THEN 1 ELSE 0 END) > 0 THEN 0
        WHEN SUM(CASE WHEN p.action = 193 THEN 1 ELSE 0 END) > 0 THEN 1 END AS [Select],
    CASE WHEN SUM(CASE WHEN p.action = 195 AND p.protecttype = 206 THEN 1 ELSE 0 END) > 0 THEN 0
        WHEN SUM(CASE WHEN p.action = 195 THEN 1 ELSE 0 END) > 0 THEN 1 END AS [Insert],
    CASE WHEN SUM(CASE WHEN p.action = 197 AND p.protecttype = 206 THEN 1 ELSE 0 END) > 0 THEN 0
        WHEN SUM(CASE WHEN p.action = 197 THEN 1 ELSE 0 END) > 0 THEN 1 END AS [Update],
    CASE WHEN SUM(CASE WHEN p.action = 196 AND p.protecttype = 206 THEN 1 ELSE 0 END) > 0 THEN 0
        WHEN SUM(CASE WHEN p.action = 196 THEN 1 ELSE 0 END) > 0 THEN 1 END AS [Delete],
    CASE WHEN SUM(CASE WHEN p.action = 224 AND p.protecttype = 206 THEN 1 ELSE 0 END) > 0 THEN 0
        WHEN SUM(CASE WHEN p.action = 224 THEN 1 ELSE 0 END) > 0 THEN 1 END AS [Execute],
    CASE WHEN SUM(CASE WHEN p.action = 26 AND p.protecttype = 206 THEN 1 ELSE 0 END) > 0 THEN 0
        WHEN SUM(CASE WHEN p.action = 26 THEN 1 ELSE 0 END) > 0 THEN 1 END AS [References]
FROM dbo.sysprotects p
JOIN dbo.sysobjects o ON o.id = p.id
WHERE o.xtype IN ('U', 'V', 'P', 'FN', 'IF', 'TF') AND OBJECTPROPERTY(o.id, 'IsMSShipped') = 0
GROUP BY o.uid, o.name, p.uid
ORDER BY 1, 2
