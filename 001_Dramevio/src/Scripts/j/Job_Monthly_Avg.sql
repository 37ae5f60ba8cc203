-- Runs of each job between the first and the last day of the chosen month (the caller puts both
-- dates in as MM/dd/yyyy): number of runs, average and total minutes.
SELECT j.name AS [Job], COUNT(*) AS [Times Run],
    CONVERT(decimal(10, 2), AVG((h.run_duration / 10000 * 3600 + h.run_duration / 100 % 100 * 60 + h.run_duration % 100) / 60.0)) AS [Avg Minutes],
    CONVERT(decimal(10, 2), SUM((h.run_duration / 10000 * 3600 + h.run_duration / 100 % 100 * 60 + h.run_duration % 100) / 60.0)) AS [Total Minutes]
FROM msdb.dbo.sysjobhistory h
JOIN msdb.dbo.sysjobs j ON j.job_id = h.job_id
WHERE h.step_id = 0
    AND h.run_date BETWEEN CONVERT(int, CONVERT(char(8), CONVERT(datetime, '?', 101), 112))
        AND CONVERT(int, CONVERT(char(8), CONVERT(datetime, '$', 101), 112))
GROUP BY j.name
ORDER BY j.name
