-- 05-QueryBatchesRaw.sql (2005: dm_exec_connections + most_recent_sql_handle): last batch of every user session.
SELECT spid AS "SPID:int", db AS "Database", login AS "Login", host AS "Host", program AS "Program",
  status AS "Status", last_batch AS "Batch Start:datetime",
  CASE WHEN status = 'sleeping' THEN last_batch END AS "Batch End:datetime", sql_text AS "Query Text:nvarchar"
FROM sessions
WHERE spid > 50 AND spid <> @spid
ORDER BY last_batch DESC;
