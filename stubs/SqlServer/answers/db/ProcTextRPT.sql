-- ProcTextRPT.sql: source text of the named procedure or function (one syscomments chunk each).
SELECT definition AS text FROM objects
WHERE definition IS NOT NULL AND db = @db COLLATE NOCASE
  AND (name = @p1 COLLATE NOCASE OR schema || '.' || name = @p1 COLLATE NOCASE);
