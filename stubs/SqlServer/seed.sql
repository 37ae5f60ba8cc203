-- Seed of the SQL Server stand-in (stubs/SqlServer), written for this project's tests and runs.
-- SQLite SQL, run once at start into an in-memory database that all connections share. Edit freely.
-- Conventions:
--   * declare columns INTEGER, FLOAT or TEXT only (REAL comes back as single precision, DATETIME is
--     parsed by the SQLite driver and fails on odd text); dates are TEXT 'YYYY-MM-DD HH:MM:SS', local
--     time, relative ones written as datetime('now','localtime','-3 days')
--   * object ids (objects.id) are unique across the whole instance, so joins need only the id
--   * flags are INTEGER 0/1; sizes say their unit in the column name (_kb, _mb, _bytes, _ms)

-- ===== server =====
-- One row. major_version picks the row of server_versions in force: 9 = SQL Server 2005, 8 = 2000.
CREATE TABLE server (
  name TEXT, major_version INTEGER, edition TEXT, collation TEXT, language TEXT,
  machine_name TEXT, instance_name TEXT, platform TEXT, cpu_count INTEGER, physical_memory_mb INTEGER,
  start_time TEXT, is_clustered INTEGER, security_mode TEXT);
INSERT INTO server VALUES ('SQLSTANDIN', 9, 'Standard Edition', 'SQL_Latin1_General_CP1_CI_AS', 'us_english',
  'SQLSTANDIN', NULL, 'NT INTEL X86', 2, 4096, datetime('now','localtime','-12 days','start of day','+6 hours'), 0, 'Mixed');

CREATE TABLE server_versions (major INTEGER PRIMARY KEY, product_version TEXT, product_level TEXT, version_text TEXT);
INSERT INTO server_versions VALUES
 (7, '7.00.1063', 'SP4', 'Microsoft SQL Server  7.00 - 7.00.1063 (Intel X86) ' || char(10) || '	Apr  9 2002 14:18:16 ' || char(10) || '	Copyright (c) 1988-2002 Microsoft Corporation' || char(10) || '	Standard Edition on Windows NT 5.0 (Build 2195: Service Pack 4)' || char(10)),
 (8, '8.00.2039', 'SP4', 'Microsoft SQL Server  2000 - 8.00.2039 (Intel X86) ' || char(10) || '	May  3 2005 23:18:38 ' || char(10) || '	Copyright (c) 1988-2003 Microsoft Corporation' || char(10) || '	Standard Edition on Windows NT 5.2 (Build 3790: Service Pack 2)' || char(10)),
 (9, '9.00.5000.00', 'SP4', 'Microsoft SQL Server 2005 - 9.00.5000.00 (Intel X86) ' || char(10) || '	Dec 10 2010 10:56:29 ' || char(10) || '	Copyright (c) 1988-2005 Microsoft Corporation' || char(10) || '	Standard Edition on Windows NT 5.2 (Build 3790: Service Pack 2)' || char(10));

-- sp_configure
CREATE TABLE configurations (name TEXT PRIMARY KEY, minimum INTEGER, maximum INTEGER, config_value INTEGER, run_value INTEGER, description TEXT);
INSERT INTO configurations VALUES
 ('allow updates', 0, 1, 0, 0, 'Allow updates to system tables'),
 ('clr enabled', 0, 1, 0, 0, 'CLR user code execution enabled in the server'),
 ('cross db ownership chaining', 0, 1, 0, 0, 'Allow cross db ownership chaining'),
 ('default language', 0, 9999, 0, 0, 'default language'),
 ('max server memory (MB)', 16, 2147483647, 2147483647, 2147483647, 'Maximum size of server memory (MB)'),
 ('max text repl size (B)', 0, 2147483647, 65536, 65536, 'Maximum size of a text field in replication.'),
 ('nested triggers', 0, 1, 1, 1, 'Allow triggers to be invoked within triggers'),
 ('remote access', 0, 1, 1, 1, 'Allow remote access'),
 ('remote login timeout (s)', 0, 2147483647, 20, 20, 'remote login timeout'),
 ('remote proc trans', 0, 1, 0, 0, 'Create DTC transaction for remote procedures'),
 ('remote query timeout (s)', 0, 2147483647, 600, 600, 'remote query timeout'),
 ('show advanced options', 0, 1, 0, 0, 'show advanced options'),
 ('user options', 0, 32767, 0, 0, 'user options');

-- ===== security =====
-- type: S = SQL login, U = Windows user, G = Windows group. password NULL = no password (SQL logins).
CREATE TABLE logins (name TEXT PRIMARY KEY COLLATE NOCASE, password TEXT, type TEXT, default_db TEXT,
  language TEXT, create_date TEXT, modify_date TEXT, is_disabled INTEGER);
INSERT INTO logins VALUES
 ('sa', 'StandIn#2005', 'S', 'master', 'us_english', datetime('now','localtime','-900 days'), datetime('now','localtime','-40 days'), 0),
 ('monitor', 'monitor', 'S', 'master', 'us_english', datetime('now','localtime','-400 days'), datetime('now','localtime','-400 days'), 0),
 ('webapp', NULL, 'S', 'SalesDB', 'us_english', datetime('now','localtime','-300 days'), datetime('now','localtime','-20 days'), 0),
 ('BUILTIN\Administrators', NULL, 'G', 'master', 'us_english', datetime('now','localtime','-900 days'), datetime('now','localtime','-900 days'), 0),
 ('SQLSTANDIN\svc_sql', NULL, 'U', 'master', 'us_english', datetime('now','localtime','-900 days'), datetime('now','localtime','-900 days'), 0);

CREATE TABLE server_role_members (role TEXT, login TEXT);
INSERT INTO server_role_members VALUES ('sysadmin', 'sa'), ('sysadmin', 'BUILTIN\Administrators'),
 ('sysadmin', 'SQLSTANDIN\svc_sql'), ('processadmin', 'monitor'), ('dbcreator', 'monitor');

-- ===== databases =====
-- state: ONLINE, OFFLINE, RESTORING, RECOVERING, SUSPECT; recovery_model: FULL, SIMPLE, BULK_LOGGED
CREATE TABLE databases (dbid INTEGER PRIMARY KEY, name TEXT UNIQUE COLLATE NOCASE, owner TEXT, state TEXT,
  is_read_only INTEGER, create_date TEXT, compatibility_level INTEGER, recovery_model TEXT, collation TEXT);
INSERT INTO databases VALUES
 (1, 'master', 'sa', 'ONLINE', 0, '2003-04-08 09:13:36', 90, 'SIMPLE', 'SQL_Latin1_General_CP1_CI_AS'),
 (2, 'tempdb', 'sa', 'ONLINE', 0, datetime('now','localtime','-12 days','start of day','+6 hours'), 90, 'SIMPLE', 'SQL_Latin1_General_CP1_CI_AS'),
 (3, 'model', 'sa', 'ONLINE', 0, '2003-04-08 09:13:36', 90, 'FULL', 'SQL_Latin1_General_CP1_CI_AS'),
 (4, 'msdb', 'sa', 'ONLINE', 0, '2005-10-14 01:54:05', 90, 'SIMPLE', 'SQL_Latin1_General_CP1_CI_AS'),
 (5, 'SalesDB', 'sa', 'ONLINE', 0, datetime('now','localtime','-420 days'), 90, 'FULL', 'SQL_Latin1_General_CP1_CI_AS'),
 (6, 'HRDB', 'sa', 'ONLINE', 0, datetime('now','localtime','-250 days'), 80, 'SIMPLE', 'SQL_Latin1_General_CP1_CI_AS'),
 (7, 'ArchiveDB', 'sa', 'ONLINE', 1, datetime('now','localtime','-30 days'), 80, 'SIMPLE', 'SQL_Latin1_General_CP1_CI_AS');

-- Files of each database (type ROWS or LOG) with their I/O figures (fn_virtualfilestats).
CREATE TABLE database_files (db TEXT, file_id INTEGER, logical_name TEXT, physical_name TEXT, type TEXT,
  size_mb FLOAT, used_mb FLOAT, max_size_mb FLOAT, growth TEXT,
  num_reads INTEGER, num_writes INTEGER, bytes_read INTEGER, bytes_written INTEGER, io_stall_ms INTEGER);
INSERT INTO database_files VALUES
 ('master', 1, 'master', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\master.mdf', 'ROWS', 4.0, 3.2, -1, '10%', 1210, 95, 9912320, 778240, 1830),
 ('master', 2, 'mastlog', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\mastlog.ldf', 'LOG', 1.0, 0.4, -1, '10%', 40, 310, 327680, 1269760, 420),
 ('tempdb', 1, 'tempdev', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\tempdb.mdf', 'ROWS', 64.0, 12.5, -1, '10%', 5230, 7710, 42844160, 63160320, 9120),
 ('tempdb', 2, 'templog', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\templog.ldf', 'LOG', 8.0, 2.1, -1, '10%', 310, 6110, 2539520, 50053120, 3310),
 ('model', 1, 'modeldev', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\model.mdf', 'ROWS', 1.5, 1.1, -1, '1MB', 35, 2, 286720, 16384, 60),
 ('model', 2, 'modellog', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\modellog.ldf', 'LOG', 0.75, 0.3, -1, '10%', 12, 4, 98304, 32768, 15),
 ('msdb', 1, 'MSDBData', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\MSDBData.mdf', 'ROWS', 12.0, 9.8, -1, '10%', 2210, 980, 18104320, 8028160, 2900),
 ('msdb', 2, 'MSDBLog', 'C:\Program Files\Microsoft SQL Server\MSSQL.1\MSSQL\Data\MSDBLog.ldf', 'LOG', 4.0, 1.2, -1, '10%', 80, 1410, 655360, 11550720, 1100),
 ('SalesDB', 1, 'SalesDB_Data', 'D:\SQLData\SalesDB.mdf', 'ROWS', 2048.0, 1536.4, -1, '256MB', 184220, 52310, 1509130240, 428523520, 912000),
 ('SalesDB', 2, 'SalesDB_Log', 'E:\SQLLogs\SalesDB_log.ldf', 'LOG', 512.0, 301.7, 2048, '64MB', 920, 88410, 7536640, 724254720, 120400),
 ('HRDB', 1, 'HRDB_Data', 'D:\SQLData\HRDB.mdf', 'ROWS', 256.0, 120.3, -1, '10%', 20110, 3920, 164741120, 32112640, 61000),
 ('HRDB', 2, 'HRDB_Log', 'E:\SQLLogs\HRDB_log.ldf', 'LOG', 64.0, 9.6, -1, '10%', 110, 5120, 901120, 41943040, 9800),
 ('ArchiveDB', 1, 'ArchiveDB_Data', 'D:\SQLData\ArchiveDB.mdf', 'ROWS', 1024.0, 980.0, -1, '10%', 3100, 12, 25395200, 98304, 15200),
 ('ArchiveDB', 2, 'ArchiveDB_Log', 'E:\SQLLogs\ArchiveDB_log.ldf', 'LOG', 32.0, 0.8, -1, '10%', 20, 14, 163840, 114688, 300);

-- Users of each database; login NULL = no login (guest, roles). type: S SQL user, U Windows user, R role.
CREATE TABLE database_users (db TEXT, name TEXT, login TEXT, type TEXT, default_schema TEXT, create_date TEXT);
INSERT INTO database_users VALUES
 ('master', 'dbo', 'sa', 'S', 'dbo', '2003-04-08 09:13:36'),
 ('master', 'guest', NULL, 'S', 'guest', '2003-04-08 09:13:36'),
 ('master', 'monitor', 'monitor', 'S', 'dbo', datetime('now','localtime','-400 days')),
 ('msdb', 'dbo', 'sa', 'S', 'dbo', '2005-10-14 01:54:05'),
 ('msdb', 'monitor', 'monitor', 'S', 'dbo', datetime('now','localtime','-400 days')),
 ('SalesDB', 'dbo', 'sa', 'S', 'dbo', datetime('now','localtime','-420 days')),
 ('SalesDB', 'webapp', 'webapp', 'S', 'dbo', datetime('now','localtime','-300 days')),
 ('SalesDB', 'monitor', 'monitor', 'S', 'dbo', datetime('now','localtime','-400 days')),
 ('SalesDB', 'public', NULL, 'R', NULL, datetime('now','localtime','-420 days')),
 ('SalesDB', 'db_datareader', NULL, 'R', NULL, datetime('now','localtime','-420 days')),
 ('HRDB', 'dbo', 'sa', 'S', 'dbo', datetime('now','localtime','-250 days')),
 ('HRDB', 'monitor', 'monitor', 'S', 'dbo', datetime('now','localtime','-250 days')),
 ('HRDB', 'hr_readers', NULL, 'R', NULL, datetime('now','localtime','-250 days')),
 ('ArchiveDB', 'dbo', 'sa', 'S', 'dbo', datetime('now','localtime','-30 days'));

CREATE TABLE database_role_members (db TEXT, role TEXT, member TEXT);
INSERT INTO database_role_members VALUES ('SalesDB', 'db_datareader', 'monitor'), ('HRDB', 'hr_readers', 'monitor');

-- ===== objects of the user databases =====
-- type as sysobjects.xtype: U table, V view, P procedure, FN scalar function, IF inline table function,
-- TF table function, TR trigger, D default, R rule, PK primary key, F foreign key, UQ unique, C check.
-- parent_id: table of a trigger or constraint (0 for none). definition: source text (T-SQL).
CREATE TABLE objects (id INTEGER PRIMARY KEY, db TEXT, name TEXT, schema TEXT, type TEXT, parent_id INTEGER,
  create_date TEXT, modify_date TEXT, definition TEXT);
INSERT INTO objects VALUES
 (1001, 'SalesDB', 'Customers', 'dbo', 'U', 0, datetime('now','localtime','-420 days'), datetime('now','localtime','-60 days'), NULL),
 (1002, 'SalesDB', 'Orders', 'dbo', 'U', 0, datetime('now','localtime','-420 days'), datetime('now','localtime','-60 days'), NULL),
 (1003, 'SalesDB', 'OrderItems', 'dbo', 'U', 0, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1004, 'SalesDB', 'Products', 'dbo', 'U', 0, datetime('now','localtime','-420 days'), datetime('now','localtime','-90 days'), NULL),
 (1005, 'SalesDB', 'OrderAudit', 'audit', 'U', 0, datetime('now','localtime','-5 hours'), datetime('now','localtime','-5 hours'), NULL),
 (1010, 'SalesDB', 'vCustomerOrders', 'dbo', 'V', 0, datetime('now','localtime','-300 days'), datetime('now','localtime','-300 days'),
  'CREATE VIEW dbo.vCustomerOrders' || char(13,10) || 'AS' || char(13,10) || 'SELECT c.CustomerID, c.Name, o.OrderID, o.OrderDate, o.Total' || char(13,10) || 'FROM dbo.Customers c JOIN dbo.Orders o ON o.CustomerID = c.CustomerID' || char(13,10)),
 (1020, 'SalesDB', 'usp_GetCustomerOrders', 'dbo', 'P', 0, datetime('now','localtime','-300 days'), datetime('now','localtime','-10 days'),
  'CREATE PROCEDURE dbo.usp_GetCustomerOrders @CustomerID int' || char(13,10) || 'AS' || char(13,10) || 'SET NOCOUNT ON' || char(13,10) || 'SELECT OrderID, OrderDate, Total FROM dbo.vCustomerOrders WHERE CustomerID = @CustomerID ORDER BY OrderDate DESC' || char(13,10)),
 (1021, 'SalesDB', 'usp_AddOrder', 'dbo', 'P', 0, datetime('now','localtime','-300 days'), datetime('now','localtime','-300 days'),
  'CREATE PROCEDURE dbo.usp_AddOrder @CustomerID int, @Total money, @OrderID int OUTPUT' || char(13,10) || 'AS' || char(13,10) || 'INSERT INTO dbo.Orders (CustomerID, Total) VALUES (@CustomerID, @Total)' || char(13,10) || 'SET @OrderID = SCOPE_IDENTITY()' || char(13,10)),
 (1030, 'SalesDB', 'fn_OrderTotal', 'dbo', 'FN', 0, datetime('now','localtime','-200 days'), datetime('now','localtime','-200 days'),
  'CREATE FUNCTION dbo.fn_OrderTotal (@OrderID int) RETURNS money' || char(13,10) || 'AS' || char(13,10) || 'BEGIN' || char(13,10) || '  RETURN (SELECT SUM(Qty * Price) FROM dbo.OrderItems WHERE OrderID = @OrderID)' || char(13,10) || 'END' || char(13,10)),
 (1031, 'SalesDB', 'fn_CustomerOrders', 'dbo', 'IF', 0, datetime('now','localtime','-200 days'), datetime('now','localtime','-200 days'),
  'CREATE FUNCTION dbo.fn_CustomerOrders (@CustomerID int) RETURNS TABLE' || char(13,10) || 'AS' || char(13,10) || 'RETURN (SELECT OrderID, OrderDate, Total FROM dbo.Orders WHERE CustomerID = @CustomerID)' || char(13,10)),
 (1032, 'SalesDB', 'fn_TopProducts', 'dbo', 'TF', 0, datetime('now','localtime','-200 days'), datetime('now','localtime','-200 days'),
  'CREATE FUNCTION dbo.fn_TopProducts (@N int) RETURNS @t TABLE (ProductID int, Name nvarchar(100), Sold int)' || char(13,10) || 'AS' || char(13,10) || 'BEGIN' || char(13,10) || '  INSERT @t SELECT TOP (@N) p.ProductID, p.Name, SUM(i.Qty) FROM dbo.Products p JOIN dbo.OrderItems i ON i.ProductID = p.ProductID GROUP BY p.ProductID, p.Name ORDER BY 3 DESC' || char(13,10) || '  RETURN' || char(13,10) || 'END' || char(13,10)),
 (1040, 'SalesDB', 'trg_Orders_Audit', 'dbo', 'TR', 1002, datetime('now','localtime','-5 hours'), datetime('now','localtime','-5 hours'),
  'CREATE TRIGGER dbo.trg_Orders_Audit ON dbo.Orders FOR INSERT, UPDATE' || char(13,10) || 'AS' || char(13,10) || 'INSERT INTO audit.OrderAudit (OrderID, ChangedAt) SELECT OrderID, GETDATE() FROM inserted' || char(13,10)),
 (1041, 'SalesDB', 'trg_OrderItems_Delete', 'dbo', 'TR', 1003, datetime('now','localtime','-200 days'), datetime('now','localtime','-200 days'),
  'CREATE TRIGGER dbo.trg_OrderItems_Delete ON dbo.OrderItems FOR DELETE' || char(13,10) || 'AS' || char(13,10) || 'IF EXISTS (SELECT * FROM deleted d JOIN dbo.Orders o ON o.OrderID = d.OrderID WHERE o.Status = 3)' || char(13,10) || '  ROLLBACK TRANSACTION' || char(13,10)),
 (1050, 'SalesDB', 'PK_Customers', 'dbo', 'PK', 1001, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1051, 'SalesDB', 'PK_Orders', 'dbo', 'PK', 1002, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1052, 'SalesDB', 'PK_OrderItems', 'dbo', 'PK', 1003, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1053, 'SalesDB', 'PK_Products', 'dbo', 'PK', 1004, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1060, 'SalesDB', 'FK_Orders_Customers', 'dbo', 'F', 1002, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1061, 'SalesDB', 'FK_OrderItems_Orders', 'dbo', 'F', 1003, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1062, 'SalesDB', 'FK_OrderItems_Products', 'dbo', 'F', 1003, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1070, 'SalesDB', 'UQ_Products_Name', 'dbo', 'UQ', 1004, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), NULL),
 (1080, 'SalesDB', 'CK_Orders_Status', 'dbo', 'C', 1002, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), '([Status] >= 0 AND [Status] <= 3)'),
 (1081, 'SalesDB', 'CK_OrderItems_Qty', 'dbo', 'C', 1003, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), '([Qty] > 0)'),
 (1090, 'SalesDB', 'DF_Customers_CreatedOn', 'dbo', 'D', 1001, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), '(getdate())'),
 (1091, 'SalesDB', 'DF_Orders_OrderDate', 'dbo', 'D', 1002, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), '(getdate())'),
 (1092, 'SalesDB', 'DF_Products_Discontinued', 'dbo', 'D', 1004, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), '(0)'),
 (1093, 'SalesDB', 'dflt_Zero', 'dbo', 'D', 0, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), 'CREATE DEFAULT dbo.dflt_Zero AS 0' || char(13,10)),
 (1095, 'SalesDB', 'r_PhoneFormat', 'dbo', 'R', 0, datetime('now','localtime','-420 days'), datetime('now','localtime','-420 days'), 'CREATE RULE dbo.r_PhoneFormat AS @phone LIKE ''[0-9][0-9][0-9]-[0-9][0-9][0-9]-[0-9][0-9][0-9][0-9]''' || char(13,10)),
 (2001, 'HRDB', 'Employees', 'dbo', 'U', 0, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2002, 'HRDB', 'Departments', 'dbo', 'U', 0, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2010, 'HRDB', 'vEmployeeDirectory', 'dbo', 'V', 0, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'),
  'CREATE VIEW dbo.vEmployeeDirectory' || char(13,10) || 'AS' || char(13,10) || 'SELECT e.EmployeeID, dbo.fn_FullName(e.EmployeeID) AS FullName, d.Name AS Department' || char(13,10) || 'FROM dbo.Employees e JOIN dbo.Departments d ON d.DeptID = e.DeptID' || char(13,10)),
 (2020, 'HRDB', 'usp_GiveRaise', 'dbo', 'P', 0, datetime('now','localtime','-2 days'), datetime('now','localtime','-2 days'),
  'CREATE PROCEDURE dbo.usp_GiveRaise @EmployeeID int, @Pct decimal(5,2)' || char(13,10) || 'AS' || char(13,10) || 'UPDATE dbo.Employees SET Salary = Salary * (1 + @Pct / 100) WHERE EmployeeID = @EmployeeID' || char(13,10)),
 (2030, 'HRDB', 'fn_FullName', 'dbo', 'FN', 0, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'),
  'CREATE FUNCTION dbo.fn_FullName (@EmployeeID int) RETURNS nvarchar(101)' || char(13,10) || 'AS' || char(13,10) || 'BEGIN' || char(13,10) || '  RETURN (SELECT FirstName + N'' '' + LastName FROM dbo.Employees WHERE EmployeeID = @EmployeeID)' || char(13,10) || 'END' || char(13,10)),
 (2040, 'HRDB', 'trg_Employees_Salary', 'dbo', 'TR', 2001, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'),
  'CREATE TRIGGER dbo.trg_Employees_Salary ON dbo.Employees FOR UPDATE' || char(13,10) || 'AS' || char(13,10) || 'IF UPDATE(Salary) AND EXISTS (SELECT * FROM inserted WHERE Salary < 0)' || char(13,10) || '  ROLLBACK TRANSACTION' || char(13,10)),
 (2050, 'HRDB', 'PK_Employees', 'dbo', 'PK', 2001, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2051, 'HRDB', 'PK_Departments', 'dbo', 'PK', 2002, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2060, 'HRDB', 'FK_Employees_Departments', 'dbo', 'F', 2001, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2061, 'HRDB', 'FK_Employees_Manager', 'dbo', 'F', 2001, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2070, 'HRDB', 'UQ_Departments_Name', 'dbo', 'UQ', 2002, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), NULL),
 (2080, 'HRDB', 'CK_Employees_Salary', 'dbo', 'C', 2001, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), '([Salary] >= 0)'),
 (2090, 'HRDB', 'DF_Employees_HireDate', 'dbo', 'D', 2001, datetime('now','localtime','-250 days'), datetime('now','localtime','-250 days'), '(getdate())'),
 (3001, 'ArchiveDB', 'OrdersArchive', 'dbo', 'U', 0, datetime('now','localtime','-30 days'), datetime('now','localtime','-30 days'), NULL);

-- Columns of tables and views, and parameters of procedures and functions (name '@...', in order;
-- a scalar function's return value is column_id 0 with name ''). type_name is the system base type;
-- user_type names a user-defined type. max_length in bytes (-1 = max). default_id / rule_id: bound
-- default or rule (objects.id), or a default constraint; 0 = none.
CREATE TABLE columns (object_id INTEGER, column_id INTEGER, name TEXT, type_name TEXT, max_length INTEGER,
  precision INTEGER, scale INTEGER, is_nullable INTEGER, is_identity INTEGER, default_id INTEGER, rule_id INTEGER,
  user_type TEXT, is_output INTEGER, PRIMARY KEY (object_id, column_id));
INSERT INTO columns VALUES
 (1001, 1, 'CustomerID', 'int', 4, 10, 0, 0, 1, 0, 0, NULL, 0),
 (1001, 2, 'Name', 'nvarchar', 200, 0, 0, 0, 0, 0, 0, NULL, 0),
 (1001, 3, 'Email', 'varchar', 100, 0, 0, 1, 0, 0, 0, NULL, 0),
 (1001, 4, 'Phone', 'varchar', 20, 0, 0, 1, 0, 0, 1095, 'PhoneNumber', 0),
 (1001, 5, 'CreatedOn', 'datetime', 8, 23, 3, 0, 0, 1090, 0, NULL, 0),
 (1001, 6, 'Balance', 'money', 8, 19, 4, 0, 0, 1093, 0, 'Amount', 0),
 (1002, 1, 'OrderID', 'int', 4, 10, 0, 0, 1, 0, 0, NULL, 0),
 (1002, 2, 'CustomerID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1002, 3, 'OrderDate', 'datetime', 8, 23, 3, 0, 0, 1091, 0, NULL, 0),
 (1002, 4, 'Total', 'money', 8, 19, 4, 0, 0, 1093, 0, 'Amount', 0),
 (1002, 5, 'Status', 'tinyint', 1, 3, 0, 0, 0, 0, 0, NULL, 0),
 (1003, 1, 'OrderID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1003, 2, 'LineNo', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1003, 3, 'ProductID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1003, 4, 'Qty', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1003, 5, 'Price', 'money', 8, 19, 4, 0, 0, 0, 0, NULL, 0),
 (1004, 1, 'ProductID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1004, 2, 'Name', 'nvarchar', 200, 0, 0, 0, 0, 0, 0, NULL, 0),
 (1004, 3, 'ListPrice', 'money', 8, 19, 4, 0, 0, 1093, 0, 'Amount', 0),
 (1004, 4, 'Discontinued', 'bit', 1, 1, 0, 0, 0, 1092, 0, NULL, 0),
 (1005, 1, 'AuditID', 'int', 4, 10, 0, 0, 1, 0, 0, NULL, 0),
 (1005, 2, 'OrderID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1005, 3, 'ChangedAt', 'datetime', 8, 23, 3, 0, 0, 0, 0, NULL, 0),
 (1010, 1, 'CustomerID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1010, 2, 'Name', 'nvarchar', 200, 0, 0, 0, 0, 0, 0, NULL, 0),
 (1010, 3, 'OrderID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1010, 4, 'OrderDate', 'datetime', 8, 23, 3, 0, 0, 0, 0, NULL, 0),
 (1010, 5, 'Total', 'money', 8, 19, 4, 0, 0, 0, 0, 'Amount', 0),
 (1020, 1, '@CustomerID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (1021, 1, '@CustomerID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (1021, 2, '@Total', 'money', 8, 19, 4, 1, 0, 0, 0, NULL, 0),
 (1021, 3, '@OrderID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 1),
 (1030, 0, '', 'money', 8, 19, 4, 1, 0, 0, 0, NULL, 1),
 (1030, 1, '@OrderID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (1031, 1, '@CustomerID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (1031, 2, 'OrderID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (1031, 3, 'OrderDate', 'datetime', 8, 23, 3, 0, 0, 0, 0, NULL, 0),
 (1031, 4, 'Total', 'money', 8, 19, 4, 0, 0, 0, 0, 'Amount', 0),
 (1032, 1, '@N', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (1032, 2, 'ProductID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (1032, 3, 'Name', 'nvarchar', 200, 0, 0, 1, 0, 0, 0, NULL, 0),
 (1032, 4, 'Sold', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (2001, 1, 'EmployeeID', 'int', 4, 10, 0, 0, 1, 0, 0, NULL, 0),
 (2001, 2, 'FirstName', 'nvarchar', 100, 0, 0, 0, 0, 0, 0, NULL, 0),
 (2001, 3, 'LastName', 'nvarchar', 100, 0, 0, 0, 0, 0, 0, NULL, 0),
 (2001, 4, 'DeptID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (2001, 5, 'ManagerID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (2001, 6, 'HireDate', 'datetime', 8, 23, 3, 0, 0, 2090, 0, NULL, 0),
 (2001, 7, 'Salary', 'decimal', 9, 10, 2, 0, 0, 0, 0, NULL, 0),
 (2002, 1, 'DeptID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (2002, 2, 'Name', 'nvarchar', 100, 0, 0, 0, 0, 0, 0, NULL, 0),
 (2010, 1, 'EmployeeID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (2010, 2, 'FullName', 'nvarchar', 202, 0, 0, 1, 0, 0, 0, NULL, 0),
 (2010, 3, 'Department', 'nvarchar', 100, 0, 0, 0, 0, 0, 0, NULL, 0),
 (2020, 1, '@EmployeeID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (2020, 2, '@Pct', 'decimal', 5, 5, 2, 1, 0, 0, 0, NULL, 0),
 (2030, 0, '', 'nvarchar', 202, 0, 0, 1, 0, 0, 0, NULL, 1),
 (2030, 1, '@EmployeeID', 'int', 4, 10, 0, 1, 0, 0, 0, NULL, 0),
 (3001, 1, 'OrderID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (3001, 2, 'CustomerID', 'int', 4, 10, 0, 0, 0, 0, 0, NULL, 0),
 (3001, 3, 'OrderDate', 'datetime', 8, 23, 3, 0, 0, 0, 0, NULL, 0),
 (3001, 4, 'Total', 'money', 8, 19, 4, 0, 0, 0, 0, NULL, 0);

-- User-defined data types (sp_addtype), with their bound default and rule.
CREATE TABLE types (db TEXT, name TEXT, schema TEXT, base_type TEXT, max_length INTEGER, precision INTEGER,
  scale INTEGER, is_nullable INTEGER, default_id INTEGER, rule_id INTEGER);
INSERT INTO types VALUES
 ('SalesDB', 'PhoneNumber', 'dbo', 'varchar', 20, 0, 0, 1, 0, 1095),
 ('SalesDB', 'Amount', 'dbo', 'money', 8, 19, 4, 0, 1093, 0);

-- Indexes (index_id 0 = heap, 1 = clustered). key_columns as sp_helpindex shows them ("a, b(-)").
CREATE TABLE indexes (object_id INTEGER, index_id INTEGER, name TEXT, type TEXT, is_unique INTEGER,
  is_primary_key INTEGER, is_unique_constraint INTEGER, key_columns TEXT, fill_factor INTEGER,
  pages INTEGER, rows INTEGER, fragmentation_pct FLOAT, PRIMARY KEY (object_id, index_id));
INSERT INTO indexes VALUES
 (1001, 1, 'PK_Customers', 'CLUSTERED', 1, 1, 0, 'CustomerID', 0, 1450, 52000, 3.2),
 (1001, 2, 'IX_Customers_Email', 'NONCLUSTERED', 0, 0, 0, 'Email', 90, 310, 52000, 41.7),
 (1002, 1, 'PK_Orders', 'CLUSTERED', 1, 1, 0, 'OrderID', 0, 8120, 410000, 12.5),
 (1002, 2, 'IX_Orders_CustomerID', 'NONCLUSTERED', 0, 0, 0, 'CustomerID, OrderDate(-)', 80, 1630, 410000, 67.9),
 (1003, 1, 'PK_OrderItems', 'CLUSTERED', 1, 1, 0, 'OrderID, LineNo', 0, 21800, 1650000, 8.1),
 (1004, 1, 'PK_Products', 'CLUSTERED', 1, 1, 0, 'ProductID', 0, 40, 1200, 0.0),
 (1004, 2, 'UQ_Products_Name', 'NONCLUSTERED', 1, 0, 1, 'Name', 0, 14, 1200, 0.0),
 (1005, 0, NULL, 'HEAP', 0, 0, 0, NULL, 0, 2, 36, 0.0),
 (2001, 1, 'PK_Employees', 'CLUSTERED', 1, 1, 0, 'EmployeeID', 0, 30, 850, 1.4),
 (2001, 2, 'IX_Employees_LastName', 'NONCLUSTERED', 0, 0, 0, 'LastName, FirstName', 70, 9, 850, 33.3),
 (2002, 1, 'PK_Departments', 'CLUSTERED', 1, 1, 0, 'DeptID', 0, 1, 12, 0.0),
 (2002, 2, 'UQ_Departments_Name', 'NONCLUSTERED', 1, 0, 1, 'Name', 0, 1, 12, 0.0),
 (3001, 0, NULL, 'HEAP', 0, 0, 0, NULL, 0, 12500, 920000, 0.0);

-- Space used per table (sp_spaceused), in KB.
CREATE TABLE table_space (object_id INTEGER PRIMARY KEY, rows INTEGER, reserved_kb INTEGER, data_kb INTEGER,
  index_kb INTEGER, unused_kb INTEGER);
INSERT INTO table_space VALUES
 (1001, 52000, 14800, 11600, 2664, 536), (1002, 410000, 80640, 64960, 13040, 2640),
 (1003, 1650000, 178400, 174400, 1232, 2768), (1004, 1200, 512, 320, 112, 80), (1005, 36, 16, 8, 0, 8),
 (2001, 850, 392, 240, 72, 80), (2002, 12, 32, 8, 8, 16), (3001, 920000, 100480, 100000, 0, 480);

-- Foreign keys column by column: constraint (objects.id), table and column -> referenced table and column.
CREATE TABLE foreign_key_columns (constraint_id INTEGER, column_order INTEGER, parent_id INTEGER,
  parent_column TEXT, referenced_id INTEGER, referenced_column TEXT);
INSERT INTO foreign_key_columns VALUES
 (1060, 1, 1002, 'CustomerID', 1001, 'CustomerID'), (1061, 1, 1003, 'OrderID', 1002, 'OrderID'),
 (1062, 1, 1003, 'ProductID', 1004, 'ProductID'), (2060, 1, 2001, 'DeptID', 2002, 'DeptID'),
 (2061, 1, 2001, 'ManagerID', 2001, 'EmployeeID');

-- Statements a trigger fires on: INSERT, UPDATE, DELETE.
CREATE TABLE trigger_events (trigger_id INTEGER, event TEXT);
INSERT INTO trigger_events VALUES (1040, 'INSERT'), (1040, 'UPDATE'), (1041, 'DELETE'), (2040, 'UPDATE');

-- Extended properties: object_id NULL = the database itself; minor_id = column_id (0 = the object).
CREATE TABLE extended_properties (db TEXT, object_id INTEGER, minor_id INTEGER, name TEXT, value TEXT);
INSERT INTO extended_properties VALUES
 ('SalesDB', NULL, 0, 'MS_Description', 'Orders and customers of the web shop'),
 ('SalesDB', 1001, 0, 'MS_Description', 'One row per customer'),
 ('SalesDB', 1001, 2, 'MS_Description', 'Customer display name'),
 ('SalesDB', 1001, 4, 'MS_Description', 'Phone as 999-999-9999'),
 ('SalesDB', 1002, 0, 'MS_Description', 'Order headers'),
 ('SalesDB', 1010, 0, 'MS_Description', 'Customers with their orders'),
 ('HRDB', 2001, 0, 'MS_Description', 'Staff, one row per employee'),
 ('HRDB', 2001, 7, 'MS_Description', 'Yearly salary in USD');

-- sysdepends: object_id uses referenced_id.
CREATE TABLE dependencies (object_id INTEGER, referenced_id INTEGER);
INSERT INTO dependencies VALUES
 (1010, 1001), (1010, 1002), (1020, 1010), (1021, 1002), (1030, 1003), (1031, 1002), (1032, 1003), (1032, 1004),
 (1040, 1005), (1041, 1002), (2010, 2001), (2010, 2002), (2010, 2030), (2020, 2001), (2030, 2001);

-- Object permissions. permission: SELECT INSERT UPDATE DELETE EXECUTE REFERENCES; state: G grant, D deny,
-- W grant with grant option. grantee: a database user or role.
CREATE TABLE permissions (object_id INTEGER, grantee TEXT, permission TEXT, state TEXT);
INSERT INTO permissions VALUES
 (1001, 'webapp', 'SELECT', 'G'), (1001, 'webapp', 'INSERT', 'G'), (1001, 'webapp', 'UPDATE', 'G'), (1001, 'webapp', 'DELETE', 'D'),
 (1002, 'webapp', 'SELECT', 'G'), (1002, 'webapp', 'INSERT', 'G'), (1004, 'webapp', 'SELECT', 'G'),
 (1010, 'public', 'SELECT', 'G'), (1020, 'webapp', 'EXECUTE', 'G'), (1021, 'webapp', 'EXECUTE', 'G'),
 (1003, 'monitor', 'SELECT', 'W'), (2001, 'hr_readers', 'SELECT', 'G'), (2001, 'hr_readers', 'UPDATE', 'D'),
 (2010, 'hr_readers', 'SELECT', 'G'), (2020, 'monitor', 'EXECUTE', 'D');

-- ===== activity =====
-- sp_who2 / sysprocesses. blocked_by 0 = not blocked (51 blocks 52, which blocks 53). pages = memusage
-- (8 KB pages); io = physical_io; cpu in ms. The stand-in's own connections get spids above the highest here.
CREATE TABLE sessions (spid INTEGER PRIMARY KEY, status TEXT, blocked_by INTEGER, command TEXT, wait_type TEXT,
  wait_time_ms INTEGER, login TEXT, db TEXT, program TEXT, host TEXT, io INTEGER, cpu INTEGER, pages INTEGER,
  memory_kb INTEGER, locks INTEGER, open_tran INTEGER, login_time TEXT, last_batch TEXT, sql_text TEXT);
INSERT INTO sessions VALUES
 (5, 'background', 0, 'LAZY WRITER', NULL, 0, 'sa', 'master', '', '', 0, 210, 0, 0, 0, 0,
  datetime('now','localtime','-12 days','start of day','+6 hours'), datetime('now','localtime','-12 days','start of day','+6 hours'), NULL),
 (51, 'sleeping', 0, 'AWAITING COMMAND', NULL, 0, 'webapp', 'SalesDB', 'SalesWeb', 'WEB01', 120, 340, 12, 96, 14, 1,
  datetime('now','localtime','-3 hours'), datetime('now','localtime','-2 minutes'),
  'BEGIN TRAN UPDATE dbo.Orders SET Status = 2 WHERE OrderID = 10248'),
 (52, 'suspended', 51, 'UPDATE', 'LCK_M_X', 95000, 'SQLSTANDIN\svc_sql', 'SalesDB', 'Sales Batch', 'APP02', 45, 80, 6, 48, 3, 1,
  datetime('now','localtime','-40 minutes'), datetime('now','localtime','-95 seconds'),
  'UPDATE dbo.Orders SET Total = Total * 1.1 WHERE CustomerID = 12'),
 (53, 'suspended', 52, 'SELECT', 'LCK_M_S', 41000, 'webapp', 'SalesDB', 'SalesWeb', 'WEB02', 8, 15, 4, 32, 1, 0,
  datetime('now','localtime','-25 minutes'), datetime('now','localtime','-41 seconds'),
  'SELECT * FROM dbo.vCustomerOrders WHERE CustomerID = 12'),
 (54, 'runnable', 0, 'SELECT', NULL, 0, 'monitor', 'HRDB', 'Microsoft SQL Server Management Studio - Query', 'DBA-PC', 3120, 9870, 210, 1680, 5, 0,
  datetime('now','localtime','-70 minutes'), datetime('now','localtime','-5 seconds'),
  'SELECT e.LastName, d.Name FROM dbo.Employees e JOIN dbo.Departments d ON d.DeptID = e.DeptID ORDER BY e.LastName'),
 (55, 'sleeping', 0, 'AWAITING COMMAND', NULL, 0, 'SQLSTANDIN\svc_sql', 'msdb', 'SQLAgent - Generic Refresher', 'SQLSTANDIN', 610, 1250, 9, 72, 0, 0,
  datetime('now','localtime','-12 days','start of day','+6 hours','+2 minutes'), datetime('now','localtime','-30 seconds'),
  'EXECUTE msdb.dbo.sp_sqlagent_get_perf_counters'),
 (56, 'runnable', 0, 'BACKUP DATABASE', NULL, 0, 'SQLSTANDIN\svc_sql', 'SalesDB', 'SQLAgent - TSQL JobStep (Job 0x1 : Step 1)', 'SQLSTANDIN', 48200, 2210, 30, 240, 2, 0,
  datetime('now','localtime','-6 minutes'), datetime('now','localtime','-6 minutes'),
  'BACKUP DATABASE [SalesDB] TO DISK = N''F:\Backup\SalesDB_full.bak'' WITH INIT');

-- ===== SQL Agent (msdb) =====
CREATE TABLE jobs (job_id INTEGER PRIMARY KEY, name TEXT, description TEXT, enabled INTEGER, category TEXT,
  owner TEXT, date_created TEXT, date_modified TEXT);
INSERT INTO jobs VALUES
 (1, 'Backup - Full (all databases)', 'Nightly full backup', 1, 'Database Maintenance', 'sa', datetime('now','localtime','-400 days'), datetime('now','localtime','-40 days')),
 (2, 'DBCC CHECKDB', 'Integrity check of the user databases', 1, 'Database Maintenance', 'sa', datetime('now','localtime','-400 days'), datetime('now','localtime','-400 days')),
 (3, 'Index Maintenance', 'Weekly index rebuild', 1, 'Database Maintenance', 'sa', datetime('now','localtime','-300 days'), datetime('now','localtime','-100 days')),
 (4, 'Transaction Log Backup', 'Log backup of SalesDB every 4 hours', 1, 'Database Maintenance', 'sa', datetime('now','localtime','-400 days'), datetime('now','localtime','-400 days')),
 (5, 'ETL Load - Sales', 'Loads the sales warehouse', 1, '[Uncategorized (Local)]', 'SQLSTANDIN\svc_sql', datetime('now','localtime','-200 days'), datetime('now','localtime','-3 days')),
 (6, 'Purge History', 'Deletes old job and backup history (disabled)', 0, 'Database Maintenance', 'sa', datetime('now','localtime','-400 days'), datetime('now','localtime','-60 days'));

-- on_success_action / on_fail_action as msdb: 1 quit reporting success, 2 quit reporting failure, 3 next step.
CREATE TABLE job_steps (job_id INTEGER, step_id INTEGER, step_name TEXT, subsystem TEXT, command TEXT,
  database_name TEXT, on_success_action INTEGER, on_fail_action INTEGER);
INSERT INTO job_steps VALUES
 (1, 1, 'Backup user databases', 'TSQL', 'EXEC dbo.BackupAll @user = 1', 'master', 3, 2),
 (1, 2, 'Backup system databases', 'TSQL', 'EXEC dbo.BackupAll @user = 0', 'master', 1, 2),
 (2, 1, 'Check SalesDB and HRDB', 'TSQL', 'DBCC CHECKDB (SalesDB); DBCC CHECKDB (HRDB)', 'master', 1, 2),
 (3, 1, 'Rebuild indexes', 'TSQL', 'EXEC dbo.RebuildIndexes @minfrag = 30', 'SalesDB', 3, 2),
 (3, 2, 'Update statistics', 'TSQL', 'EXEC sp_updatestats', 'SalesDB', 1, 2),
 (4, 1, 'Backup log', 'TSQL', 'BACKUP LOG SalesDB TO DISK = N''F:\Backup\SalesDB_log.trn''', 'master', 1, 2),
 (5, 1, 'Extract', 'CmdExec', 'dtexec /f "E:\ETL\ExtractSales.dtsx"', 'master', 3, 2),
 (5, 2, 'Load', 'TSQL', 'EXEC dbo.LoadSales', 'SalesDB', 1, 2),
 (6, 1, 'Purge', 'TSQL', 'EXEC msdb.dbo.sp_purge_jobhistory @oldest_date = NULL', 'msdb', 1, 2);

-- Schedules as msdb sysschedules (freq_type 4 daily, 8 weekly; freq_subday_type 1 once, 8 hours;
-- active_start_time HHMMSS), with the next run as a date.
CREATE TABLE job_schedules (schedule_id INTEGER PRIMARY KEY, job_id INTEGER, name TEXT, enabled INTEGER,
  freq_type INTEGER, freq_interval INTEGER, freq_subday_type INTEGER, freq_subday_interval INTEGER,
  active_start_time INTEGER, active_end_time INTEGER, next_run TEXT);
INSERT INTO job_schedules VALUES
 (1, 1, 'Nightly 01:00', 1, 4, 1, 1, 0, 10000, 235959, datetime('now','localtime','start of day','+1 day','+1 hours')),
 (2, 2, 'Nightly 02:00', 1, 4, 1, 1, 0, 20000, 235959, datetime('now','localtime','start of day','+1 day','+2 hours')),
 (3, 3, 'Sundays 01:15', 1, 8, 1, 1, 0, 11500, 235959, datetime('now','localtime','weekday 0','start of day','+75 minutes')),
 (4, 4, 'Every 4 hours', 1, 4, 1, 8, 4, 0, 235959,
  datetime('now','localtime','start of day','+' || ((CAST(strftime('%H','now','localtime') AS INTEGER) / 4 + 1) * 4) || ' hours')),
 (5, 5, 'Daily 03:00', 1, 4, 1, 1, 0, 30000, 235959, datetime('now','localtime','start of day','+1 day','+3 hours')),
 (6, 5, 'Afternoon refresh 15:30', 1, 4, 1, 1, 0, 153000, 235959, datetime('now','localtime','start of day','+15 hours','+30 minutes')),
 (7, 6, 'Monthly', 0, 16, 1, 1, 0, 40000, 235959, NULL);

-- sysjobhistory: step_id 0 = job outcome. run_status: 0 failed, 1 succeeded, 2 retry, 3 cancelled, 4 running.
CREATE TABLE job_history (instance_id INTEGER PRIMARY KEY AUTOINCREMENT, job_id INTEGER, step_id INTEGER,
  step_name TEXT, run_status INTEGER, run_start TEXT, run_duration_s INTEGER, message TEXT);
-- About a month of runs, ending now: job 1 daily 01:00, 2 daily 02:00, 3 Sundays 01:15 (overlaps job 1),
-- 4 every 4 hours, 5 daily 03:00 plus a rerun at 01:10 two days ago (overlaps jobs 1 and 2).
CREATE TEMP TABLE job_runs AS
WITH RECURSIVE d(n) AS (SELECT 0 UNION ALL SELECT n + 1 FROM d WHERE n < 31),
hours(h) AS (VALUES (0), (4), (8), (12), (16), (20)),
runs(job_id, run_start, dur, status) AS (
  SELECT 1, datetime('now','localtime','start of day','-' || n || ' days','+1 hours'), 1500 + (n * 97) % 900, CASE WHEN n % 11 = 4 THEN 0 ELSE 1 END FROM d
  UNION ALL SELECT 2, datetime('now','localtime','start of day','-' || n || ' days','+2 hours'), 500 + (n * 53) % 300, 1 FROM d
  UNION ALL SELECT 3, datetime('now','localtime','start of day','-' || n || ' days','+75 minutes'), 3000 + (n * 31) % 600, 1 FROM d
    WHERE strftime('%w', 'now', 'localtime', '-' || n || ' days') = '0'
  UNION ALL SELECT 4, datetime('now','localtime','start of day','-' || n || ' days','+' || h || ' hours'), 120 + (n * 7 + h) % 90,
    CASE WHEN n = 6 AND h = 12 THEN 0 ELSE 1 END FROM d, hours
  UNION ALL SELECT 5, datetime('now','localtime','start of day','-' || n || ' days','+3 hours'), 1100 + (n * 41) % 700, CASE WHEN n = 2 THEN 0 ELSE 1 END FROM d
  UNION ALL SELECT 5, datetime('now','localtime','start of day','-2 days','+70 minutes'), 3300, 1
)
SELECT * FROM runs WHERE datetime(run_start, '+' || dur || ' seconds') < datetime('now','localtime') ORDER BY run_start;
INSERT INTO job_history (job_id, step_id, step_name, run_status, run_start, run_duration_s, message)
SELECT r.job_id, s.step_id, s.step_name,
  CASE WHEN r.status = 0 AND s.step_id = k.steps THEN 0 ELSE 1 END,
  datetime(r.run_start, '+' || ((s.step_id - 1) * r.dur / k.steps) || ' seconds'), r.dur / k.steps,
  CASE WHEN r.status = 0 AND s.step_id = k.steps THEN 'Executed as user: SQLSTANDIN\svc_sql. The step failed.'
       ELSE 'Executed as user: SQLSTANDIN\svc_sql. The step succeeded.' END
FROM job_runs r JOIN job_steps s ON s.job_id = r.job_id
JOIN (SELECT job_id, max(step_id) AS steps FROM job_steps GROUP BY job_id) k ON k.job_id = r.job_id
ORDER BY r.run_start, s.step_id;
INSERT INTO job_history (job_id, step_id, step_name, run_status, run_start, run_duration_s, message)
SELECT job_id, 0, '(Job outcome)', status, run_start, dur,
  CASE status WHEN 1 THEN 'The job succeeded.  The Job was invoked by Schedule ' || job_id || '.'
    ELSE 'The job failed.  The Job was invoked by Schedule ' || job_id || '.' END
FROM job_runs ORDER BY run_start;
DROP TABLE job_runs;

-- ===== server resources =====
-- xp_fixeddrives
CREATE TABLE drives (drive TEXT PRIMARY KEY, free_mb INTEGER, total_mb INTEGER);
INSERT INTO drives VALUES ('C', 10240, 40960), ('D', 51200, 204800), ('E', 1890, 20480), ('F', 152300, 512000);

-- sysmessages / sys.messages (language_id 1033 = us_english)
CREATE TABLE messages (error INTEGER, severity INTEGER, language_id INTEGER, description TEXT);
INSERT INTO messages VALUES
 (102, 15, 1033, 'Incorrect syntax near ''%.*ls''.'),
 (156, 15, 1033, 'Incorrect syntax near the keyword ''%.*ls''.'),
 (208, 16, 1033, 'Invalid object name ''%.*ls''.'),
 (245, 16, 1033, 'Conversion failed when converting the %ls value ''%.*ls'' to data type %ls.'),
 (515, 16, 1033, 'Cannot insert the value NULL into column ''%.*ls'', table ''%.*ls''; column does not allow nulls. %ls fails.'),
 (547, 16, 1033, 'The %ls statement conflicted with the %ls constraint "%.*ls". The conflict occurred in database "%.*ls", table "%.*ls"%ls%.*ls%ls.'),
 (911, 16, 1033, 'Database ''%.*ls'' does not exist. Make sure that the name is entered correctly.'),
 (1205, 13, 1033, 'Transaction (Process ID %d) was deadlocked on %.*ls resources with another process and has been chosen as the deadlock victim. Rerun the transaction.'),
 (2627, 14, 1033, 'Violation of %ls constraint ''%.*ls''. Cannot insert duplicate key in object ''%.*ls''.'),
 (2812, 16, 1033, 'Could not find stored procedure ''%.*ls''.'),
 (4060, 11, 1033, 'Cannot open database "%.*ls" requested by the login. The login failed.'),
 (8134, 16, 1033, 'Divide by zero error encountered.'),
 (9002, 17, 1033, 'The transaction log for database ''%.*ls'' is full. To find out why space in the log cannot be reused, see the log_reuse_wait_desc column in sys.databases'),
 (17883, 10, 1033, 'Process %ld:%ld:%ld (0x%lx) Worker 0x%p appears to be non-yielding on Scheduler %ld.'),
 (18456, 14, 1033, 'Login failed for user ''%.*ls''.%.*ls');

-- msdb backupset + backupmediafamily. type: D full, I differential, L log.
CREATE TABLE backups (backup_id INTEGER PRIMARY KEY AUTOINCREMENT, db TEXT, type TEXT, backup_start TEXT,
  backup_finish TEXT, size_bytes INTEGER, device_name TEXT, user_name TEXT);
INSERT INTO backups (db, type, backup_start, backup_finish, size_bytes, device_name, user_name)
WITH RECURSIVE d(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM d WHERE n < 7)
SELECT b.name, 'D', datetime('now','localtime','start of day','-' || n || ' days','+1 hours','+' || (b.dbid * 3) || ' minutes'),
  datetime('now','localtime','start of day','-' || n || ' days','+1 hours','+' || (b.dbid * 3 + 2) || ' minutes'),
  CAST(f.used_mb * 1048576 AS INTEGER), 'F:\Backup\' || b.name || '_full_' || strftime('%Y%m%d', 'now', 'localtime', '-' || n || ' days') || '.bak',
  'SQLSTANDIN\svc_sql'
FROM d, databases b JOIN database_files f ON f.db = b.name AND f.type = 'ROWS'
WHERE b.name NOT IN ('tempdb', 'ArchiveDB')
ORDER BY 3;
INSERT INTO backups (db, type, backup_start, backup_finish, size_bytes, device_name, user_name)
WITH RECURSIVE h(n) AS (SELECT 1 UNION ALL SELECT n + 1 FROM h WHERE n < 12)
SELECT 'SalesDB', 'L', datetime('now','localtime','-' || (n * 4) || ' hours'), datetime('now','localtime','-' || (n * 4) || ' hours','+40 seconds'),
  5242880 + n * 131072, 'F:\Backup\SalesDB_log.trn', 'SQLSTANDIN\svc_sql' FROM h ORDER BY 3;
INSERT INTO backups (db, type, backup_start, backup_finish, size_bytes, device_name, user_name) VALUES
 ('ArchiveDB', 'D', datetime('now','localtime','-29 days'), datetime('now','localtime','-29 days','+4 minutes'), 1027604480, 'F:\Backup\ArchiveDB_initial.bak', 'sa'),
 ('SalesDB', 'I', datetime('now','localtime','start of day','+13 hours'), datetime('now','localtime','start of day','+13 hours','+50 seconds'), 88080384, 'F:\Backup\SalesDB_diff.bak', 'sa');

-- Gauges: one row, percentages 0-100; workload = the overall figure the graph plots.
CREATE TABLE performance (cpu_pct INTEGER, io_pct INTEGER, memory_pct INTEGER, workload INTEGER);
INSERT INTO performance VALUES (23, 12, 61, 37);

-- sysperfinfo / sys.dm_os_performance_counters (cache statistics and the like).
CREATE TABLE perf_counters (object_name TEXT, counter_name TEXT, instance_name TEXT, cntr_value INTEGER, cntr_type INTEGER);
INSERT INTO perf_counters VALUES
 ('SQLServer:Buffer Manager', 'Buffer cache hit ratio', '', 4127, 537003264),
 ('SQLServer:Buffer Manager', 'Buffer cache hit ratio base', '', 4196, 1073939712),
 ('SQLServer:Buffer Manager', 'Page life expectancy', '', 1840, 65792),
 ('SQLServer:Buffer Manager', 'Total pages', '', 131072, 65792),
 ('SQLServer:Cache Manager', 'Cache Hit Ratio', '_Total', 1730, 537003264),
 ('SQLServer:Cache Manager', 'Cache Hit Ratio Base', '_Total', 1905, 1073939712),
 ('SQLServer:Cache Manager', 'Cache Object Counts', 'SQL Plans', 412, 65792),
 ('SQLServer:Cache Manager', 'Cache Object Counts', 'Object Plans', 57, 65792),
 ('SQLServer:Cache Manager', 'Cache Pages', 'SQL Plans', 6120, 65792),
 ('SQLServer:Cache Manager', 'Cache Pages', 'Object Plans', 1830, 65792),
 ('SQLServer:Cache Manager', 'Cache Use Counts/sec', '_Total', 2290411, 272696576),
 ('SQLServer:General Statistics', 'User Connections', '', 6, 65792),
 ('SQLServer:Memory Manager', 'Total Server Memory (KB)', '', 1048576, 65792),
 ('SQLServer:Memory Manager', 'Target Server Memory (KB)', '', 1712128, 65792);

-- syscacheobjects / sys.dm_exec_query_stats: cached plans with their totals (cpu and elapsed in ms).
-- obj_type: Adhoc, Prepared, Proc, View, Trigger.
CREATE TABLE query_stats (plan_id INTEGER PRIMARY KEY, db TEXT, object_id INTEGER, cache_type TEXT, obj_type TEXT,
  use_count INTEGER, size_kb INTEGER, sql_text TEXT, execution_count INTEGER, total_reads INTEGER,
  total_physical_reads INTEGER, total_writes INTEGER, total_cpu_ms INTEGER, total_elapsed_ms INTEGER,
  creation_time TEXT, last_execution_time TEXT);
INSERT INTO query_stats VALUES
 (1, 'SalesDB', 1020, 'Compiled Plan', 'Proc', 18230, 72, 'CREATE PROCEDURE dbo.usp_GetCustomerOrders @CustomerID int AS SET NOCOUNT ON SELECT OrderID, OrderDate, Total FROM dbo.vCustomerOrders WHERE CustomerID = @CustomerID ORDER BY OrderDate DESC',
  18230, 912400, 1200, 0, 41200, 96100, datetime('now','localtime','-3 days'), datetime('now','localtime','-1 minutes')),
 (2, 'SalesDB', 1021, 'Compiled Plan', 'Proc', 5410, 48, 'CREATE PROCEDURE dbo.usp_AddOrder @CustomerID int, @Total money, @OrderID int OUTPUT AS INSERT INTO dbo.Orders (CustomerID, Total) VALUES (@CustomerID, @Total) SET @OrderID = SCOPE_IDENTITY()',
  5410, 43280, 40, 16230, 5100, 11800, datetime('now','localtime','-3 days'), datetime('now','localtime','-4 minutes')),
 (3, 'SalesDB', NULL, 'Compiled Plan', 'Adhoc', 3, 24, 'SELECT * FROM dbo.Orders WHERE OrderDate >= ''20240101''',
  3, 195000, 8100, 0, 3900, 12800, datetime('now','localtime','-5 hours'), datetime('now','localtime','-2 hours')),
 (4, 'SalesDB', NULL, 'Compiled Plan', 'Prepared', 940, 32, '(@p0 int)SELECT Name, Email FROM dbo.Customers WHERE CustomerID = @p0',
  940, 2820, 15, 0, 310, 900, datetime('now','localtime','-1 days'), datetime('now','localtime','-30 seconds')),
 (5, 'HRDB', 2020, 'Compiled Plan', 'Proc', 12, 16, 'CREATE PROCEDURE dbo.usp_GiveRaise @EmployeeID int, @Pct decimal(5,2) AS UPDATE dbo.Employees SET Salary = Salary * (1 + @Pct / 100) WHERE EmployeeID = @EmployeeID',
  12, 96, 2, 24, 9, 20, datetime('now','localtime','-2 days'), datetime('now','localtime','-20 hours')),
 (6, 'HRDB', NULL, 'Compiled Plan', 'Adhoc', 1, 40, 'SELECT e.LastName, d.Name FROM dbo.Employees e JOIN dbo.Departments d ON d.DeptID = e.DeptID ORDER BY e.LastName',
  1, 61, 4, 0, 12, 48, datetime('now','localtime','-70 minutes'), datetime('now','localtime','-5 seconds')),
 (7, 'msdb', NULL, 'Compiled Plan', 'Adhoc', 2870, 56, 'SELECT j.name, h.run_status FROM msdb.dbo.sysjobs j JOIN msdb.dbo.sysjobhistory h ON h.job_id = j.job_id',
  2870, 1148000, 30, 0, 28700, 40100, datetime('now','localtime','-12 days'), datetime('now','localtime','-30 seconds')),
 (8, 'SalesDB', 1040, 'Compiled Plan', 'Trigger', 5410, 16, 'CREATE TRIGGER dbo.trg_Orders_Audit ON dbo.Orders FOR INSERT, UPDATE AS INSERT INTO audit.OrderAudit (OrderID, ChangedAt) SELECT OrderID, GETDATE() FROM inserted',
  5410, 16230, 0, 5410, 1300, 2600, datetime('now','localtime','-5 hours'), datetime('now','localtime','-4 minutes'));
