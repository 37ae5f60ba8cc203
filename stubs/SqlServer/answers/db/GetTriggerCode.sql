-- GetTriggerCode.sql: source text of the trigger @p1.
SELECT definition AS text FROM objects WHERE type = 'TR' AND db = @db COLLATE NOCASE AND name = @p1 COLLATE NOCASE;
