-- Every user object of the database as "owner.name" with its type; on SQL Server 2005 the owner
-- is the schema (sysobjects.uid holds the schema id there).
DECLARE @owner nvarchar(40)
IF CONVERT(int, @@microsoftversion / 0x01000000) >= 9
    SET @owner = N'SCHEMA_NAME(o.uid)'
ELSE
    SET @owner = N'USER_NAME(o.uid)'
EXEC (N'SELECT ' + @owner + N' + ''.'' + o.name AS [Object],
    CASE o.xtype WHEN ''U'' THEN ''user table'' WHEN ''V'' THEN ''view'' WHEN ''P'' THEN ''Stored Procedure''
        WHEN ''D'' THEN ''default'' WHEN ''R'' THEN ''rule'' WHEN ''TR'' THEN ''trigger''
        WHEN ''IF'' THEN ''Inlined Table-Function'' WHEN ''TF'' THEN ''Table Function'' WHEN ''FN'' THEN ''scalar function''
        WHEN ''PK'' THEN ''Primary Key'' WHEN ''F'' THEN ''Foreign Key'' WHEN ''UQ'' THEN ''Unique Constraint''
        WHEN ''C'' THEN ''Check Constraint'' END AS [Type]
FROM dbo.sysobjects o
WHERE o.xtype IN (''U'', ''V'', ''P'', ''D'', ''R'', ''TR'', ''IF'', ''TF'', ''FN'', ''PK'', ''F'', ''UQ'', ''C'')
    AND OBJECTPROPERTY(o.id, ''IsMSShipped'') = 0
ORDER BY o.xtype, 1')
