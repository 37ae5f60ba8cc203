-- Job_duration_by_step.sql: job history rows started on day @p1 (MM/dd/yyyy).
SELECT time(h.run_start) AS "Run Time", j.name AS "Job", h.step_id AS "Step:int", h.step_name AS "Step Name",
  (h.run_duration_s / 3600) || ':' || (h.run_duration_s / 60 % 60) || ':' || (h.run_duration_s % 60) AS "Duration (h:m:s)",
  CASE h.run_status WHEN 0 THEN 'Failed' WHEN 1 THEN 'Succeeded' WHEN 2 THEN 'Retry' WHEN 3 THEN 'Canceled'
    WHEN 4 THEN 'In Progress' END AS "Outcome"
FROM job_history h JOIN jobs j ON j.job_id = h.job_id
WHERE date(h.run_start) = (substr(@p1, 7, 4) || '-' || substr(@p1, 1, 2) || '-' || substr(@p1, 4, 2))
ORDER BY time(h.run_start), j.name, h.step_id;
