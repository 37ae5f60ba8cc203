-- match: SELECT o.name, c1.name AS column_name, USER_NAME(r.uid) AS ref_owner, r.name AS ref_table, c2.name AS ref_column, f.keyno FROM dbo.sysforeignkeys f JOIN dbo.sysobjects o ON o.id = f.constid JOIN dbo.syscolumns c1 ON c1.id = f.fkeyid AND c1.colid = f.fkey JOIN dbo.sysobjects r ON r.id = f.rkeyid JOIN dbo.syscolumns c2 ON c2.id = f.rkeyid AND c2.colid = f.rkey WHERE f.fkeyid = @id ORDER BY o.name, f.keyno
-- SQL-DMO replacement: foreign keys of a table, column by column.
SELECT o.name, k.parent_column AS column_name, r.schema AS ref_owner, r.name AS ref_table, k.referenced_column AS ref_column,
  k.column_order AS "keyno:int"
FROM foreign_key_columns k JOIN objects o ON o.id = k.constraint_id JOIN objects r ON r.id = k.referenced_id
WHERE k.parent_id = @id
ORDER BY o.name COLLATE NOCASE, k.column_order;
