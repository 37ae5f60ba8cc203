-- QueryBatchesRaw.sql (2000: sysprocesses + fn_get_sql): the last batch of every user session.
SELECT spid AS "SPID:int", db AS "Database", login AS "Login", host AS "Host", program AS "Program",
  status AS "Status", command AS "Command", cpu AS "CPU (ms):int", io AS "Physical IO:bigint",
  login_time AS "Login Time:datetime", last_batch AS "Last Batch:datetime", sql_text AS "Query Text:nvarchar"
FROM sessions
WHERE spid > 50 AND spid <> @spid
ORDER BY last_batch DESC;
