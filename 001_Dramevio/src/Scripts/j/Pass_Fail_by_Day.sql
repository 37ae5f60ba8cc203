-- Job outcomes per day: failed, succeeded, retry, canceled and in progress.
SELECT CONVERT(datetime, CONVERT(char(8), h.run_date)) AS [Run Date],
    SUM(CASE h.run_status WHEN 0 THEN 1 ELSE 0 END) AS [Failed],
    SUM(CASE h.run_status WHEN 1 THEN 1 ELSE 0 END) AS [Succeeded],
    SUM(CASE h.run_status WHEN 2 THEN 1 ELSE 0 END) AS [Retry],
    SUM(CASE h.run_status WHEN 3 THEN 1 ELSE 0 END) AS [Canceled],
    SUM(CASE h.run_status WHEN 4 THEN 1 ELSE 0 END) AS [In Progress]
FROM msdb.dbo.sysjobhistory h
WHERE h.step_id = 0
GROUP BY h.run_date
ORDER BY h.run_date DESC
