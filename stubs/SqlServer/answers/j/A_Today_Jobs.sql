-- A_Today_Jobs.sql: enabled jobs whose next scheduled run falls on day @p1 (MM/dd/yyyy).
SELECT j.name AS "Job", s.name AS "Schedule", s.next_run AS "Next Run:datetime", j.category AS "Category"
FROM jobs j JOIN job_schedules s ON s.job_id = j.job_id
WHERE j.enabled = 1 AND s.enabled = 1 AND date(s.next_run) = (substr(@p1, 7, 4) || '-' || substr(@p1, 1, 2) || '-' || substr(@p1, 4, 2))
ORDER BY time(s.next_run), j.name;
