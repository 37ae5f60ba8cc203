-- Overall workload (0-100) for the graph: CPU and I/O busy shares, memory in use against its target,
-- procedure cache misses and blocked sessions, weighted into one number.
SET NOCOUNT ON
DECLARE @cpu float, @io float, @mem float, @miss float, @blocked float
SELECT @cpu = 100.0 * @@CPU_BUSY / (@@CPU_BUSY + @@IO_BUSY + @@IDLE),
    @io = 100.0 * @@IO_BUSY / (@@CPU_BUSY + @@IO_BUSY + @@IDLE)
SELECT @mem = ISNULL((SELECT 100.0 * t.cntr_value / g.cntr_value
    FROM master.dbo.sysperfinfo t, master.dbo.sysperfinfo g
    WHERE t.object_name LIKE '%Memory Manager%' AND t.counter_name = 'Total Server Memory (KB)'
      AND g.object_name LIKE '%Memory Manager%' AND g.counter_name = 'Target Server Memory (KB)'
      AND g.cntr_value > 0), 0)
SELECT @miss = ISNULL((SELECT 100.0 - 100.0 * r.cntr_value / b.cntr_value
    FROM master.dbo.sysperfinfo r, master.dbo.sysperfinfo b
    WHERE r.object_name LIKE '%Cache Manager%' AND r.counter_name = 'Cache Hit Ratio' AND r.instance_name = '_Total'
      AND b.object_name LIKE '%Cache Manager%' AND b.counter_name = 'Cache Hit Ratio Base' AND b.instance_name = '_Total'
      AND b.cntr_value > 0), 0)
SELECT @blocked = 100.0 * (SELECT COUNT(*) FROM master.dbo.sysprocesses WHERE blocked > 0)
    / (SELECT COUNT(*) FROM master.dbo.sysprocesses)
SELECT CONVERT(int, ROUND(0.35 * @cpu + 0.2 * @io + 0.25 * @mem + 0.1 * @miss + 0.1 * @blocked, 0)) AS Workload
