-- match: SELECT i.indid, i.name, INDEXPROPERTY(i.id, i.name, 'IsClustered') AS is_clustered, INDEXPROPERTY(i.id, i.name, 'IsUnique') AS is_unique, CASE WHEN k.xtype = 'PK' THEN 1 ELSE 0 END AS is_primary_key, CASE WHEN k.xtype = 'UQ' THEN 1 ELSE 0 END AS is_unique_constraint, i.OrigFillFactor AS fill_factor, c.name AS column_name, INDEXKEY_PROPERTY(i.id, i.indid, ik.keyno, 'IsDescending') AS is_descending, ik.keyno FROM dbo.sysindexes i JOIN dbo.sysindexkeys ik ON ik.id = i.id AND ik.indid = i.indid JOIN dbo.syscolumns c ON c.id = ik.id AND c.colid = ik.colid LEFT JOIN dbo.sysobjects k ON k.name = i.name AND k.parent_obj = i.id AND k.xtype IN ('PK', 'UQ') WHERE i.id = @id AND i.indid BETWEEN 1 AND 254 AND INDEXPROPERTY(i.id, i.name, 'IsStatistics') = 0 AND INDEXPROPERTY(i.id, i.name, 'IsHypothetical') = 0 ORDER BY i.indid, ik.keyno
-- SQL-DMO replacement: index keys, one row per key column (indexes.key_columns "a, b(-)" split up).
WITH RECURSIVE split(indid, keyno, item, rest) AS (
  SELECT index_id, 0, NULL, key_columns || ',' FROM indexes WHERE object_id = @id AND index_id BETWEEN 1 AND 254
  UNION ALL
  SELECT indid, keyno + 1, trim(substr(rest, 1, instr(rest, ',') - 1)), substr(rest, instr(rest, ',') + 1) FROM split WHERE rest <> ''
)
SELECT i.index_id AS "indid:int", i.name, CASE WHEN i.type = 'CLUSTERED' THEN 1 ELSE 0 END AS "is_clustered:int",
  i.is_unique AS "is_unique:int", i.is_primary_key AS "is_primary_key:int", i.is_unique_constraint AS "is_unique_constraint:int",
  i.fill_factor AS "fill_factor:int", replace(s.item, '(-)', '') AS column_name,
  CASE WHEN s.item LIKE '%(-)' THEN 1 ELSE 0 END AS "is_descending:int", s.keyno AS "keyno:int"
FROM split s JOIN indexes i ON i.object_id = @id AND i.index_id = s.indid
WHERE s.keyno > 0
ORDER BY i.index_id, s.keyno;
