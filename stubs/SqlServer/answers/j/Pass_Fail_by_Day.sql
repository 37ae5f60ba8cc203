-- Pass_Fail_by_Day.sql: job outcomes per day.
SELECT date(run_start) AS "Run Date:datetime",
  sum(run_status = 0) AS "Failed:int", sum(run_status = 1) AS "Succeeded:int", sum(run_status = 2) AS "Retry:int",
  sum(run_status = 3) AS "Canceled:int", sum(run_status = 4) AS "In Progress:int"
FROM job_history
WHERE step_id = 0
GROUP BY date(run_start)
ORDER BY date(run_start) DESC;
