-- match: sp_MSdependencies N'?', null, 266751
-- SQL-DMO replacement (mScriptObj.DepXChildren): sp_MSdependencies with the children flag: every object
-- that needs [owner].[name] (@p1), at any depth: views, procedures, functions and triggers that use it
-- (sysdepends), triggers on it, tables whose foreign keys reference it, columns of its type, columns
-- bound to it. Columns: oType (1 UDF, 4 view, 8 table, 16 procedure, 64 default, 128 rule, 256
-- trigger, 4096 user type), oObjName, oOwner, oSequence (depth).
WITH RECURSIVE
  arg(owner, name) AS (SELECT replace(substr(@p1, 2, instr(@p1, '].[') - 2), ']]', ']'),
                              replace(substr(@p1, instr(@p1, '].[') + 3, length(@p1) - instr(@p1, '].[') - 3), ']]', ']')),
  me(node) AS (SELECT 'o' || o.id FROM objects o, arg a
               WHERE o.db = @db COLLATE NOCASE AND o.schema = a.owner COLLATE NOCASE AND o.name = a.name COLLATE NOCASE),
  -- edges(child, parent): the child needs the parent. Nodes are 'o' || objects.id, or 't' || type name.
  edges(child, parent) AS (
    SELECT 'o' || d.object_id, 'o' || d.referenced_id FROM dependencies d JOIN objects o ON o.id = d.object_id
      WHERE o.db = @db COLLATE NOCASE
    UNION SELECT 'o' || id, 'o' || parent_id FROM objects WHERE type = 'TR' AND db = @db COLLATE NOCASE
    UNION SELECT 'o' || k.parent_id, 'o' || k.referenced_id FROM foreign_key_columns k JOIN objects o ON o.id = k.parent_id
      WHERE o.db = @db COLLATE NOCASE AND k.parent_id <> k.referenced_id
    UNION SELECT 'o' || c.object_id, 't' || c.user_type FROM columns c JOIN objects o ON o.id = c.object_id
      WHERE o.db = @db COLLATE NOCASE AND c.user_type IS NOT NULL
    UNION SELECT 'o' || c.object_id, 'o' || c.rule_id FROM columns c JOIN objects o ON o.id = c.object_id
      WHERE o.db = @db COLLATE NOCASE AND o.type = 'U' AND c.rule_id <> 0
    UNION SELECT 'o' || c.object_id, 'o' || c.default_id FROM columns c JOIN objects o ON o.id = c.object_id
      JOIN objects d ON d.id = c.default_id AND d.type = 'D' AND d.parent_id = 0
      WHERE o.db = @db COLLATE NOCASE AND o.type = 'U'
    UNION SELECT 't' || name, 'o' || rule_id FROM types WHERE db = @db COLLATE NOCASE AND rule_id <> 0
    UNION SELECT 't' || name, 'o' || default_id FROM types WHERE db = @db COLLATE NOCASE AND default_id <> 0),
  walk(node, level) AS (
    SELECT node, 0 FROM me
    UNION SELECT e.child, w.level + 1 FROM walk w JOIN edges e ON e.parent = w.node WHERE w.level < 16),
  found(node, seq) AS (SELECT node, MIN(level) FROM walk WHERE level > 0 AND node NOT IN (SELECT node FROM me) GROUP BY node)
SELECT CASE WHEN o.id IS NULL THEN 4096 WHEN o.type = 'U' THEN 8 WHEN o.type = 'V' THEN 4 WHEN o.type = 'P' THEN 16
    WHEN o.type IN ('FN', 'IF', 'TF') THEN 1 WHEN o.type = 'D' THEN 64 WHEN o.type = 'R' THEN 128 WHEN o.type = 'TR' THEN 256
    ELSE 0 END AS "oType:int",
  coalesce(o.name, substr(f.node, 2)) AS oObjName,
  coalesce(o.schema, (SELECT t.schema FROM types t WHERE t.db = @db COLLATE NOCASE AND 't' || t.name = f.node)) AS oOwner,
  f.seq AS "oSequence:int"
FROM found f LEFT JOIN objects o ON f.node = 'o' || o.id
ORDER BY f.seq ASC, oObjName COLLATE NOCASE;
