-- Incoming batches of the user sessions (SQL Server 2005): SPID, login, database, login time,
-- last batch, SQL text.
SELECT s.session_id AS [SPID], s.login_name AS [Login], DB_NAME(p.dbid) AS [Database],
    s.login_time AS [Login Time], p.last_batch AS [Last Batch], t.text AS [SQL],
    s.host_name AS [Host]
FROM sys.dm_exec_sessions s
JOIN sys.dm_exec_connections c ON c.session_id = s.session_id
JOIN master.dbo.sysprocesses p ON p.spid = s.session_id AND p.ecid = 0
CROSS APPLY sys.dm_exec_sql_text(c.most_recent_sql_handle) t
WHERE s.session_id > 50 AND s.session_id <> @@SPID
ORDER BY p.last_batch DESC
