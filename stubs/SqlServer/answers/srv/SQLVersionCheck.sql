-- SQLVersionCheck.sql: major version in force (server.major_version: 9 = 2005, 8 = 2000).
SELECT major_version AS "MajorVersion:int" FROM server;
