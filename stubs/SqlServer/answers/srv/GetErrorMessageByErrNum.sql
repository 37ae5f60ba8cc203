-- GetErrorMessageByErrNum.sql: sysmessages text of error @p1 (us_english); no row when unknown.
SELECT description AS "description" FROM messages WHERE error = CAST(@p1 AS INTEGER) AND language_id = 1033;
