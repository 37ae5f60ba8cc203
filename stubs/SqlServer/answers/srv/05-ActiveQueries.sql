-- 05-ActiveQueries.sql (2005: dm_exec_requests): user sessions running now.
SELECT spid AS "SPID:int", db AS "Database", login AS "Login", host AS "Host", program AS "Program",
  status AS "Status", command AS "Command", blocked_by AS "Blocked By:int", wait_type AS "Wait Type:nvarchar",
  wait_time_ms AS "Wait (ms):int", cpu AS "CPU (ms):int", io AS "Reads:bigint", 0 AS "Writes:bigint",
  last_batch AS "Started:datetime", sql_text AS "Query Text:nvarchar"
FROM sessions
WHERE spid > 50 AND spid <> @spid AND status NOT IN ('sleeping', 'background')
ORDER BY cpu DESC;
