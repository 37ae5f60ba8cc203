-- Server settings checked against the suggested values (SQL Server 2005: sys.configurations).
SELECT c.name AS [Setting],
    CONVERT(int, c.value) AS [Configured Value],
    CONVERT(int, c.value_in_use) AS [Running Value],
    s.suggested AS [Suggested Value],
    CASE WHEN CONVERT(int, c.value_in_use) = s.suggested THEN 'OK' ELSE 'Review' END AS [Status],
    s.reason AS [Comment]
FROM sys.configurations c
JOIN (SELECT 'allow updates' AS name, 0 AS suggested, 'Direct updates of the system tables should stay off' AS reason
      UNION ALL SELECT 'cross db ownership chaining', 0, 'Ownership chains across databases open security holes'
      UNION ALL SELECT 'nested triggers', 1, 'Triggers are expected to fire within triggers'
      UNION ALL SELECT 'remote access', 1, 'Remote servers and tools need remote access'
      UNION ALL SELECT 'remote login timeout (s)', 20, 'Default remote login timeout'
      UNION ALL SELECT 'remote query timeout (s)', 600, 'Default remote query timeout'
      UNION ALL SELECT 'remote proc trans', 0, 'Distributed transactions only where they are needed'
      UNION ALL SELECT 'show advanced options', 0, 'Advanced options are best left hidden'
      UNION ALL SELECT 'user options', 0, 'Server-wide user options change every connection'
      UNION ALL SELECT 'max text repl size (B)', 65536, 'Default text replication size') s ON s.name = c.name
ORDER BY c.name
