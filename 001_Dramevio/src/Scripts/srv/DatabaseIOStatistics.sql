-- I/O of every database file (fn_virtualfilestats) and its share of the I/O of all databases.
SET NOCOUNT ON
CREATE TABLE #io ([Database] sysname, [File] sysname, Reads bigint, Writes bigint, BytesRead bigint,
    BytesWritten bigint, IoStallMS bigint)
DECLARE @dbid int, @fileid int
DECLARE f CURSOR LOCAL FAST_FORWARD FOR SELECT dbid, fileid FROM master.dbo.sysaltfiles WHERE dbid > 0
OPEN f
FETCH NEXT FROM f INTO @dbid, @fileid
WHILE @@FETCH_STATUS = 0
BEGIN
    INSERT #io SELECT DB_NAME(@dbid), (SELECT RTRIM(name) FROM master.dbo.sysaltfiles WHERE dbid = @dbid AND fileid = @fileid),
        NumberReads, NumberWrites, BytesRead, BytesWritten, IoStallMS
    FROM ::fn_virtualfilestats(@dbid, @fileid)
    FETCH NEXT FROM f INTO @dbid, @fileid
END
CLOSE f
DEALLOCATE f
DECLARE @total float
SELECT @total = SUM(BytesRead + BytesWritten) FROM #io
SELECT [Database], [File], Reads AS [Reads], Writes AS [Writes], BytesRead AS [Bytes Read],
    BytesWritten AS [Bytes Written], IoStallMS AS [IO Stall (ms)],
    CONVERT(decimal(5, 2), 100.0 * (BytesRead + BytesWritten) / @total) AS [% of Total I/O]
FROM #io
ORDER BY BytesRead + BytesWritten DESC
DROP TABLE #io
