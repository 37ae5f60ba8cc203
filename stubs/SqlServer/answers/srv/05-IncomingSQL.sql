-- 05-IncomingSQL.sql (2005): SPID, login, database, login time, last batch, SQL text.
SELECT spid AS "SPID:int", login AS "Login", db AS "Database", login_time AS "Login Time:datetime",
  last_batch AS "Last Batch:datetime", sql_text AS "SQL", host AS "Host"
FROM sessions
WHERE spid > 50 AND spid <> @spid AND sql_text IS NOT NULL
ORDER BY last_batch DESC;
