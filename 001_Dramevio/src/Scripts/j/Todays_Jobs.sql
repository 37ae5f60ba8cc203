-- Enabled jobs whose next scheduled run falls on the chosen day (SQL Server 2000: sysjobschedules).
SELECT j.name AS [Job], s.name AS [Schedule],
    CONVERT(datetime, CONVERT(char(8), s.next_run_date) + ' '
        + STUFF(STUFF(RIGHT('000000' + CONVERT(varchar(6), s.next_run_time), 6), 5, 0, ':'), 3, 0, ':')) AS [Next Run],
    c.name AS [Category]
FROM msdb.dbo.sysjobs j
JOIN msdb.dbo.sysjobschedules s ON s.job_id = j.job_id
JOIN msdb.dbo.syscategories c ON c.category_id = j.category_id
WHERE j.enabled = 1 AND s.enabled = 1
    AND s.next_run_date = CONVERT(int, CONVERT(char(8), CONVERT(datetime, '?', 101), 112))
ORDER BY s.next_run_time, j.name
