-- GetObjectXtype.sql: sysobjects.xtype (char(2), so one-letter codes are padded) of the named object.
SELECT substr(type || '  ', 1, 2) AS xtype FROM objects WHERE db = @db COLLATE NOCASE AND name = @p1 COLLATE NOCASE;
