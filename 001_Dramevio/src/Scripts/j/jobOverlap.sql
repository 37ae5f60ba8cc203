-- Job runs started on the chosen day (the caller puts the date in as MM/dd/yyyy), by start time:
-- run date, start time, duration (h:m:s), job, step; Keep = 1 for the job outcome rows.
SELECT CONVERT(datetime, CONVERT(char(8), h.run_date)) AS [Run Date],
    STUFF(STUFF(RIGHT('000000' + CONVERT(varchar(6), h.run_time), 6), 5, 0, ':'), 3, 0, ':') AS [Run Time],
    CONVERT(varchar(10), h.run_duration / 10000) + ':' + CONVERT(varchar(2), h.run_duration / 100 % 100) + ':'
        + CONVERT(varchar(2), h.run_duration % 100) AS [Run Duration],
    j.name AS [job], h.step_name AS [Step],
    CASE WHEN h.step_id = 0 THEN '1' ELSE '0' END AS [Keep]
FROM msdb.dbo.sysjobhistory h
JOIN msdb.dbo.sysjobs j ON j.job_id = h.job_id
WHERE h.run_date = CONVERT(int, CONVERT(char(8), CONVERT(datetime, '?', 101), 112))
ORDER BY h.run_date, h.run_time, h.step_id
