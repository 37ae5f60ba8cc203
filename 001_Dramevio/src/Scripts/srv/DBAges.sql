-- Age of every database in days since it was created.
SELECT name AS [Database], crdate AS [Created], DATEDIFF(dd, crdate, GETDATE()) AS [Age (Days)]
FROM master.dbo.sysdatabases
ORDER BY crdate
