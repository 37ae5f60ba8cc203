-- getSQLText.sql: the session's last batch (sys.dm_exec_sql_text), 255 characters, as EventInfo.
SELECT substr(sql_text, 1, 255) AS "EventInfo:nvarchar" FROM sessions WHERE spid = @p1 AND sql_text IS NOT NULL;
