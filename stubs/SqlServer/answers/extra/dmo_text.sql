-- match: SELECT m.text FROM dbo.syscomments m WHERE m.id = @id ORDER BY m.number, m.colid
-- SQL-DMO replacement: source text of an object (one syscomments chunk here).
SELECT definition AS text FROM objects WHERE id = @id AND definition IS NOT NULL;
