-- Job_Monthly_Avg.sql: job runs (outcome rows) from day @p1 to day @p2 (MM/dd/yyyy).
SELECT j.name AS "Job", count(*) AS "Times Run:int",
  round(avg(h.run_duration_s / 60.0), 2) AS "Avg Minutes:decimal(10,2)",
  round(sum(h.run_duration_s / 60.0), 2) AS "Total Minutes:decimal(10,2)"
FROM job_history h JOIN jobs j ON j.job_id = h.job_id
WHERE h.step_id = 0 AND date(h.run_start) BETWEEN (substr(@p1, 7, 4) || '-' || substr(@p1, 1, 2) || '-' || substr(@p1, 4, 2)) AND (substr(@p2, 7, 4) || '-' || substr(@p2, 1, 2) || '-' || substr(@p2, 4, 2))
GROUP BY j.name
ORDER BY j.name COLLATE NOCASE;
