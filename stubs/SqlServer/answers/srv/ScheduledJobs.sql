-- ScheduledJobs.sql (2000: sysjobschedules) and 05-ScheduledJobs.sql (2005: sysjobschedules + sysschedules): jobs with their schedules and next run.
SELECT j.name AS "Job Name", CASE j.enabled WHEN 1 THEN 'Yes' ELSE 'No' END AS "Job Enabled",
  s.name AS "Schedule", CASE s.enabled WHEN 1 THEN 'Yes' ELSE 'No' END AS "Schedule Enabled",
  CASE s.freq_type WHEN 1 THEN 'Once' WHEN 4 THEN 'Daily' WHEN 8 THEN 'Weekly' WHEN 16 THEN 'Monthly'
    WHEN 32 THEN 'Monthly relative' WHEN 64 THEN 'When SQL Agent starts' ELSE 'Other' END AS "Frequency",
  s.next_run AS "Next Run:datetime", j.category AS "Category", j.owner AS "Owner"
FROM jobs j JOIN job_schedules s ON s.job_id = j.job_id
ORDER BY j.name COLLATE NOCASE, s.name COLLATE NOCASE;
