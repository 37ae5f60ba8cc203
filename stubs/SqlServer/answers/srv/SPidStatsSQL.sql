-- SPidStatsSQL.sql: the seed's sessions as sysprocesses gives them; wait in seconds after the command.
SELECT spid AS "SPID:int", blocked_by AS "Blocker:int",
  upper(command) || '\' || printf('%.1f', wait_time_ms / 1000.0) AS "Command:nvarchar",
  login AS "Login:nvarchar", db AS "DB:nvarchar", program AS "App:nvarchar", host AS "Host:nvarchar",
  io AS "IO:bigint", cpu AS "CPU:int", pages AS "Pages:int", memory_kb / 1024.0 AS "Memory:decimal",
  locks AS "Locks:int",
  CAST((julianday('now', 'localtime') - julianday(login_time)) * 1440 AS INTEGER) AS "Minutes:int"
FROM sessions ORDER BY spid;
