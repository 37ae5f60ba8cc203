-- Incoming batches of the user sessions (SQL Server 2000): SPID, login, SQL text, batch date.
DECLARE @s TABLE (spid smallint, loginame sysname NULL, qtext nvarchar(4000) NULL, last_batch datetime,
    dbname sysname NULL, hostname nchar(128) NULL, sql_handle binary(20))
INSERT @s (spid, loginame, last_batch, dbname, hostname, sql_handle)
SELECT spid, RTRIM(loginame), last_batch, DB_NAME(dbid), RTRIM(hostname), sql_handle
FROM master.dbo.sysprocesses
WHERE spid > 50 AND spid <> @@SPID AND sql_handle <> 0x0000000000000000000000000000000000000000
DECLARE @spid smallint, @h binary(20), @q nvarchar(4000)
DECLARE c CURSOR LOCAL FAST_FORWARD FOR SELECT spid, sql_handle FROM @s
OPEN c
FETCH NEXT FROM c INTO @spid, @h
WHILE @@FETCH_STATUS = 0
BEGIN
    SET @q = NULL
    SELECT @q = CONVERT(nvarchar(4000), text) FROM ::fn_get_sql(@h)
    UPDATE @s SET qtext = @q WHERE spid = @spid
    FETCH NEXT FROM c INTO @spid, @h
END
CLOSE c
DEALLOCATE c
SELECT spid AS [SPID], loginame AS [Login], qtext AS [SQL], last_batch AS [Batch Date], dbname AS [Database],
    hostname AS [Host]
FROM @s
WHERE qtext IS NOT NULL
ORDER BY last_batch DESC
