-- inputBuffer.sql: DBCC INPUTBUFFER(spid): EventType, Parameters, EventInfo (255 characters).
SELECT 'Language Event' AS "EventType:nvarchar", 0 AS "Parameters:int", substr(coalesce(sql_text, ''), 1, 255) AS "EventInfo:nvarchar"
FROM sessions WHERE spid = @p1;
