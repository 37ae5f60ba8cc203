EXEC sp_helpindex N'?'
