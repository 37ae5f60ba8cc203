-- Table level extended properties of a table (owner and name given; SQL Server 2000 and 2005).
SELECT CAST(p.value AS nvarchar(4000)) AS [Table Level Extended Properties]
FROM ::fn_listextendedproperty(NULL, N'user', N'~', N'table', N'?', NULL, NULL) p
