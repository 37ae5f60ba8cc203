-- The last batch of every user session, newest first (SQL Server 2000: sysprocesses, the text of each batch from fn_get_sql).
DECLARE @s TABLE (spid smallint, dbname sysname NULL, loginame sysname NULL, hostname nchar(128) NULL,
    program_name nchar(128) NULL, status nchar(30) NULL, cmd nchar(16) NULL, cpu int, physical_io bigint,
    login_time datetime, last_batch datetime, sql_handle binary(20), qtext nvarchar(4000) NULL)
INSERT @s (spid, dbname, loginame, hostname, program_name, status, cmd, cpu, physical_io, login_time, last_batch, sql_handle)
SELECT  spid, DB_NAME(dbid), loginame, hostname, program_name, status, cmd, cpu, physical_io, login_time, last_batch, sql_handle
FROM master.dbo.sysprocesses
WHERE spid > 50 AND spid <> @@SPID
ORDER BY last_batch DESC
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
SELECT spid AS [SPID], dbname AS [Database], RTRIM(loginame) AS [Login], RTRIM(hostname) AS [Host],
    RTRIM(program_name) AS [Program], RTRIM(status) AS [Status], RTRIM(cmd) AS [Command],
    cpu AS [CPU (ms)], physical_io AS [Physical IO], login_time AS [Login Time], last_batch AS [Last Batch],
    qtext AS [Query Text]
FROM @s
ORDER BY last_batch DESC
