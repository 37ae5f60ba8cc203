-- DBAges.sql: days since each database was created.
SELECT name AS "Database", create_date AS "Created:datetime",
  CAST(julianday(date('now', 'localtime')) - julianday(date(create_date)) AS INTEGER) AS "Age (Days):int"
FROM databases
ORDER BY create_date;
