-- KillSPID.sql: KILL ends the session; an unknown one gives error 6106 as SQL Server does.
SELECT raise_error(6106, 'Process ID ' || @p1 || ' is not an active process ID.')
 WHERE NOT EXISTS (SELECT 1 FROM sessions WHERE spid = @p1);
DELETE FROM sessions WHERE spid = @p1;
