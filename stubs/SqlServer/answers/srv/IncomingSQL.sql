-- IncomingSQL.sql (2000): SPID, login, SQL text, batch date of the user sessions that sent a batch.
SELECT spid AS "SPID:int", login AS "Login", sql_text AS "SQL", last_batch AS "Batch Date:datetime",
  db AS "Database", host AS "Host"
FROM sessions
WHERE spid > 50 AND spid <> @spid AND sql_text IS NOT NULL
ORDER BY last_batch DESC;
