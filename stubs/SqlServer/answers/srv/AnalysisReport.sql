-- AnalysisReport.sql and 05-AnalysisReport.sql (2005: sys.configurations): the settings the script checks, with the suggested values the script lists.
WITH s(name, suggested, reason) AS (VALUES
  ('allow updates', 0, 'Direct updates of the system tables should stay off'),
  ('cross db ownership chaining', 0, 'Ownership chains across databases open security holes'),
  ('nested triggers', 1, 'Triggers are expected to fire within triggers'),
  ('remote access', 1, 'Remote servers and tools need remote access'),
  ('remote login timeout (s)', 20, 'Default remote login timeout'),
  ('remote query timeout (s)', 600, 'Default remote query timeout'),
  ('remote proc trans', 0, 'Distributed transactions only where they are needed'),
  ('show advanced options', 0, 'Advanced options are best left hidden'),
  ('user options', 0, 'Server-wide user options change every connection'),
  ('max text repl size (B)', 65536, 'Default text replication size'))
SELECT c.name AS "Setting", c.config_value AS "Configured Value:int", c.run_value AS "Running Value:int",
  s.suggested AS "Suggested Value:int", CASE WHEN c.run_value = s.suggested THEN 'OK' ELSE 'Review' END AS "Status",
  s.reason AS "Comment"
FROM configurations c JOIN s ON s.name = c.name
ORDER BY c.name;
