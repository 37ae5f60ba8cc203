-- User Connections: one row per session of master.dbo.sysprocesses (SQL Server 2000 and 2005), in the
-- column order the window reads: SPID, Blocker (0 = none), Command ("CMD\seconds waited"), Login, DB,
-- App, Host, IO, CPU (ms), Pages (memusage), Memory (MB), Locks, Minutes connected.
SELECT p.spid AS SPID,
    p.blocked AS Blocker,
    RTRIM(p.cmd) + '\' + CONVERT(varchar(20), CONVERT(decimal(18, 1), p.waittime / 1000.0)) AS Command,
    RTRIM(p.loginame) AS Login,
    ISNULL(DB_NAME(p.dbid), '') AS DB,
    RTRIM(p.program_name) AS App,
    RTRIM(p.hostname) AS Host,
    p.physical_io AS IO,
    p.cpu AS CPU,
    p.memusage AS Pages,
    CONVERT(decimal(18, 2), p.memusage * 8 / 1024.0) AS Memory,
    (SELECT COUNT(*) FROM master.dbo.syslockinfo l WHERE l.req_spid = p.spid) AS Locks,
    DATEDIFF(minute, p.login_time, GETDATE()) AS Minutes
FROM master.dbo.sysprocesses p
ORDER BY p.spid
