EXEC master.dbo.sp_server_info
