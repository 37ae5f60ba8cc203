-- TableCreateDate.sql: creation date of the named object.
SELECT create_date AS "Creation date:datetime" FROM objects WHERE db = @db COLLATE NOCASE AND name = @p1 COLLATE NOCASE;
