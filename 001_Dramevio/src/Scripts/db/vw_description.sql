-- Extended properties of a view (owner and name given; SQL Server 2000 and 2005).
SELECT CAST(p.value AS nvarchar(4000)) AS [View Description]
FROM ::fn_listextendedproperty(NULL, N'user', N'~', N'view', N'?', NULL, NULL) p
