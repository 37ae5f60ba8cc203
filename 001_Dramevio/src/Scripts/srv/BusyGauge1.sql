-- Gauges: CPU %, memory % and I/O % (0-100). CPU and I/O are the shares of busy time since the server
-- started (@@CPU_BUSY, @@IO_BUSY, @@IDLE); memory is total over target server memory (sysperfinfo).
SELECT CONVERT(int, 100.0 * @@CPU_BUSY / (@@CPU_BUSY + @@IO_BUSY + @@IDLE)) AS [CPU],
    ISNULL((SELECT CONVERT(int, 100.0 * t.cntr_value / g.cntr_value)
        FROM master.dbo.sysperfinfo t, master.dbo.sysperfinfo g
        WHERE t.object_name LIKE '%Memory Manager%' AND t.counter_name = 'Total Server Memory (KB)'
          AND g.object_name LIKE '%Memory Manager%' AND g.counter_name = 'Target Server Memory (KB)'
          AND g.cntr_value > 0), 0) AS [Memory],
    CONVERT(int, 100.0 * @@IO_BUSY / (@@CPU_BUSY + @@IO_BUSY + @@IDLE)) AS [IO]
