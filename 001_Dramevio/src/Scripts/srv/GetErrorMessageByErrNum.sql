-- Message text of an error number (us_english); the caller puts the number in.
SELECT description
FROM master.dbo.sysmessages
WHERE error = ? AND msglangid = 1033
