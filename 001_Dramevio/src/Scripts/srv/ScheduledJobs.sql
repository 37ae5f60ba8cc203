-- Scheduled jobs with their schedules and next run (SQL Server 2000: msdb sysjobschedules).
SELECT j.name AS [Job Name],
    CASE j.enabled WHEN 1 THEN 'Yes' ELSE 'No' END AS [Job Enabled],
    s.name AS [Schedule],
    CASE s.enabled WHEN 1 THEN 'Yes' ELSE 'No' END AS [Schedule Enabled],
    CASE s.freq_type WHEN 1 THEN 'Once' WHEN 4 THEN 'Daily' WHEN 8 THEN 'Weekly' WHEN 16 THEN 'Monthly'
        WHEN 32 THEN 'Monthly relative' WHEN 64 THEN 'When SQL Agent starts' ELSE 'Other' END AS [Frequency],
    CASE WHEN s.next_run_date = 0 THEN NULL
        ELSE CONVERT(datetime, CONVERT(char(8), s.next_run_date) + ' '
            + STUFF(STUFF(RIGHT('000000' + CONVERT(varchar(6), s.next_run_time), 6), 5, 0, ':'), 3, 0, ':')) END AS [Next Run],
    c.name AS [Category],
    SUSER_SNAME(j.owner_sid) AS [Owner]
FROM msdb.dbo.sysjobs j
JOIN msdb.dbo.sysjobschedules s ON s.job_id = j.job_id
JOIN msdb.dbo.syscategories c ON c.category_id = j.category_id
ORDER BY j.name, s.name
