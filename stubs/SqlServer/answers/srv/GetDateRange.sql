-- GetDateRange.sql: objects of every database created within the last hours (@p1 = "-24").
SELECT db AS "Database", name AS "Object", schema AS "Owner", type AS "Type", create_date AS "Created:datetime"
FROM objects
WHERE create_date >= datetime('now', 'localtime', @p1 || ' hours')
ORDER BY create_date DESC;
