-- Source text of the named procedure or function, one row per syscomments chunk.
SELECT m.text FROM dbo.syscomments m WHERE m.id = OBJECT_ID(N'?') ORDER BY m.number, m.colid
