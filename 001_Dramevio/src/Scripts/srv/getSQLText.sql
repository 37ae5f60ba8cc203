-- Last batch a session sent (SQL Server 2005), cut to 255 characters as DBCC INPUTBUFFER gives it.
SELECT LEFT(t.[text], 255) AS EventInfo
FROM sys.dm_exec_connections c
CROSS APPLY sys.dm_exec_sql_text(c.most_recent_sql_handle) t
WHERE c.session_id = ?
