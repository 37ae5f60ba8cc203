-- Server settings checked against the suggested values (SQL Server 2000: sysconfigures, syscurconfigs).
SELECT v.name AS [Setting],
    c.value AS [Configured Value],
    r.value AS [Running Value],
    s.suggested AS [Suggested Value],
    CASE WHEN r.value = s.suggested THEN 'OK' ELSE 'Review' END AS [Status],
    s.reason AS [Comment]
FROM master.dbo.spt_values v
JOIN master.dbo.sysconfigures c ON c.config = v.number
JOIN master.dbo.syscurconfigs r ON r.config = v.number
JOIN (SELECT 'allow updates' AS name, 0 AS suggested, 'Direct updates of the system tables should stay off' AS reason
      UNION ALL SELECT 'cross db ownership chaining', 0, 'Ownership chains across databases open security holes'
      UNION ALL SELECT 'nested triggers', 1, 'Triggers are expected to fire within triggers'
      UNION ALL SELECT 'remote access', 1, 'Remote servers and tools need remote access'
      UNION ALL SELECT 'remote login timeout (s)', 20, 'Default remote login timeout'
      UNION ALL SELECT 'remote query timeout (s)', 600, 'Default remote query timeout'
      UNION ALL SELECT 'remote proc trans', 0, 'Distributed transactions only where they are needed'
      UNION ALL SELECT 'show advanced options', 0, 'Advanced options are best left hidden'
      UNION ALL SELECT 'user options', 0, 'Server-wide user options change every connection'
      UNION ALL SELECT 'max text repl size (B)', 65536, 'Default text replication size') s ON s.name = v.name
WHERE v.type = 'C'
ORDER BY v.name
