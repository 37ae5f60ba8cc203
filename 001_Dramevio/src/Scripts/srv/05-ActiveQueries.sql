-- Queries running now (SQL Server 2005: sys.dm_exec_requests).
SELECT r.session_id AS [SPID], DB_NAME(r.database_id) AS [Database], s.login_name AS [Login],
    s.host_name AS [Host], s.program_name AS [Program], r.status AS [Status], r.command AS [Command],
    r.blocking_session_id AS [Blocked By], r.wait_type AS [Wait Type], r.wait_time AS [Wait (ms)],
    r.cpu_time AS [CPU (ms)], r.reads AS [Reads], r.writes AS [Writes], r.start_time AS [Started],
    t.text AS [Query Text]
FROM sys.dm_exec_requests r
JOIN sys.dm_exec_sessions s ON s.session_id = r.session_id
CROSS APPLY sys.dm_exec_sql_text(r.sql_handle) t
WHERE r.session_id > 50 AND r.session_id <> @@SPID
ORDER BY r.cpu_time DESC
