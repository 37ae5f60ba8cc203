-- jobOverlap.sql: job history rows started on day @p1 (MM/dd/yyyy) by start time; Keep = 1 for job outcomes.
SELECT date(h.run_start) AS "Run Date:datetime", time(h.run_start) AS "Run Time",
  (h.run_duration_s / 3600) || ':' || (h.run_duration_s / 60 % 60) || ':' || (h.run_duration_s % 60) AS "Run Duration",
  j.name AS "job", h.step_name AS "Step", CASE WHEN h.step_id = 0 THEN '1' ELSE '0' END AS "Keep"
FROM job_history h JOIN jobs j ON j.job_id = h.job_id
WHERE date(h.run_start) = (substr(@p1, 7, 4) || '-' || substr(@p1, 1, 2) || '-' || substr(@p1, 4, 2))
ORDER BY h.run_start, h.step_id;
