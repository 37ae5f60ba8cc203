-- Job steps run on the chosen day (the caller puts the date in as MM/dd/yyyy): start time, job,
-- step, duration (h:m:s) and outcome.
SELECT STUFF(STUFF(RIGHT('000000' + CONVERT(varchar(6), h.run_time), 6), 5, 0, ':'), 3, 0, ':') AS [Run Time],
    j.name AS [Job], h.step_id AS [Step], h.step_name AS [Step Name],
    CONVERT(varchar(10), h.run_duration / 10000) + ':' + CONVERT(varchar(2), h.run_duration / 100 % 100) + ':'
        + CONVERT(varchar(2), h.run_duration % 100) AS [Duration (h:m:s)],
    CASE h.run_status WHEN 0 THEN 'Failed' WHEN 1 THEN 'Succeeded' WHEN 2 THEN 'Retry' WHEN 3 THEN 'Canceled'
        WHEN 4 THEN 'In Progress' END AS [Outcome]
FROM msdb.dbo.sysjobhistory h
JOIN msdb.dbo.sysjobs j ON j.job_id = h.job_id
WHERE h.run_date = CONVERT(int, CONVERT(char(8), CONVERT(datetime, '?', 101), 112))
ORDER BY h.run_time, j.name, h.step_id
