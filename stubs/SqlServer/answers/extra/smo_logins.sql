-- match: SELECT l.name, l.createdate, l.updatedate, l.isntname, l.isntgroup, l.dbname, la.alias FROM master.dbo.syslogins l LEFT JOIN master.dbo.syslanguages la ON la.name = l.language ORDER BY l.name
-- SMO replacement (stubs/Replacements/Smo.vb), the logins of the server: one row a login, ordered by
-- name as the server's case-insensitive collation does; isntname/isntgroup from the login type, and
-- alias as master.dbo.syslanguages gives it for the login's language.
SELECT name,
       create_date AS "createdate:datetime",
       modify_date AS "updatedate:datetime",
       CASE WHEN type IN ('U', 'G') THEN 1 ELSE 0 END AS "isntname:int",
       CASE WHEN type = 'G' THEN 1 ELSE 0 END AS "isntgroup:int",
       default_db AS dbname,
       CASE language WHEN 'us_english' THEN 'English' WHEN 'British' THEN 'British English'
                     WHEN 'Deutsch' THEN 'German' WHEN 'Français' THEN 'French' ELSE language END AS alias
FROM logins
ORDER BY name COLLATE NOCASE;
