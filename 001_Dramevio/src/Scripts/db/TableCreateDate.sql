-- Creation date of the named object.
SELECT o.crdate AS [Creation date] FROM dbo.sysobjects o WHERE o.name = N'?'
