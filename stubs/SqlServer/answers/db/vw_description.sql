-- vw_description.sql: extended properties of the view itself (@p1 owner, @p2 name).
SELECT e.value AS "View Description"
FROM extended_properties e JOIN objects o ON o.id = e.object_id
WHERE o.db = @db COLLATE NOCASE AND o.schema = @p1 COLLATE NOCASE AND o.name = @p2 COLLATE NOCASE
  AND o.type = 'V' AND e.minor_id = 0;
