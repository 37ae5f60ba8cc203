-- 05-BasicConnectionInfo.sql (2005: dm_exec_connections/sessions): every user connection.
SELECT spid AS "SPID:int", db AS "Database", login AS "Login", host AS "Host", program AS "Program",
  host AS "Client Address", 'TCP' AS "Transport", login_time AS "Connected:datetime",
  status AS "Status", cpu AS "CPU (ms):int", io AS "Reads:bigint", 0 AS "Writes:bigint", sql_text AS "Query Text:nvarchar"
FROM sessions
WHERE spid > 50 AND spid <> @spid
ORDER BY spid;
