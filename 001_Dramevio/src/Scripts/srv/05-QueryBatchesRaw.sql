-- The last batch of every user session, newest first (SQL Server 2005).
SELECT c.session_id AS [SPID], DB_NAME(p.dbid) AS [Database], s.login_name AS [Login],
    s.host_name AS [Host], s.program_name AS [Program], s.status AS [Status],
    s.last_request_start_time AS [Batch Start], s.last_request_end_time AS [Batch End],
    t.text AS [Query Text]
FROM sys.dm_exec_connections c
JOIN sys.dm_exec_sessions s ON s.session_id = c.session_id
JOIN master.dbo.sysprocesses p ON p.spid = c.session_id AND p.ecid = 0
CROSS APPLY sys.dm_exec_sql_text(c.most_recent_sql_handle) t
WHERE c.session_id > 50 AND c.session_id <> @@SPID
ORDER BY s.last_request_start_time DESC
