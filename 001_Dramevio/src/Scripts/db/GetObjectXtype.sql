-- Type code (sysobjects.xtype) of the named object (SQL Server 2000 and 2005).
SELECT o.xtype FROM dbo.sysobjects o WHERE o.name = N'?'
