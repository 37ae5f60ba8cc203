-- Objects created in every database in the last hours (the caller puts "-" and the hours in).
SET NOCOUNT ON
CREATE TABLE #added ([Database] sysname, [Object] sysname, [Owner] sysname NULL, [Type] char(2), [Created] datetime)
DECLARE @name sysname
DECLARE dbs CURSOR LOCAL FAST_FORWARD FOR
    SELECT name FROM master.dbo.sysdatabases WHERE DATABASEPROPERTYEX(name, 'Status') = 'ONLINE'
OPEN dbs
FETCH NEXT FROM dbs INTO @name
WHILE @@FETCH_STATUS = 0
BEGIN
    EXEC ('INSERT #added SELECT N''' + @name + ''', o.name, USER_NAME(o.uid), o.xtype, o.crdate FROM ['
        + @name + '].dbo.sysobjects o WHERE o.crdate >= DATEADD(hh, ~, GETDATE())')
    FETCH NEXT FROM dbs INTO @name
END
CLOSE dbs
DEALLOCATE dbs
SELECT [Database], [Object], [Owner], [Type], [Created] FROM #added ORDER BY [Created] DESC
DROP TABLE #added
