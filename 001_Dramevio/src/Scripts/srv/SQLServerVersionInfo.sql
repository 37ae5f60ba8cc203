EXEC master.dbo.xp_msver
