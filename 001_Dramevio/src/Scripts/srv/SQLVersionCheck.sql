-- Major version of the server (7 = SQL Server 7.0, 8 = 2000, 9 = 2005) in column 0.
SELECT CONVERT(int, @@microsoftversion / 0x01000000) AS MajorVersion
