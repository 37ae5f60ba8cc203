EXEC master.dbo.sp_configure
