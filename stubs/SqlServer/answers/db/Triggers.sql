-- Triggers.sql: triggers of the named table and the statements they fire on.
SELECT tr.name AS Trigger_name,
  CASE WHEN EXISTS (SELECT 1 FROM trigger_events e WHERE e.trigger_id = tr.id AND e.event = 'DELETE') THEN 'Yes' ELSE 'No' END AS "For Delete",
  CASE WHEN EXISTS (SELECT 1 FROM trigger_events e WHERE e.trigger_id = tr.id AND e.event = 'INSERT') THEN 'Yes' ELSE 'No' END AS "For Insert",
  CASE WHEN EXISTS (SELECT 1 FROM trigger_events e WHERE e.trigger_id = tr.id AND e.event = 'UPDATE') THEN 'Yes' ELSE 'No' END AS "For Update"
FROM objects tr JOIN objects t ON t.id = tr.parent_id
WHERE tr.type = 'TR' AND t.db = @db COLLATE NOCASE
  AND (t.name = @p1 COLLATE NOCASE OR t.schema || '.' || t.name = @p1 COLLATE NOCASE)
ORDER BY tr.name COLLATE NOCASE;
