-- GraphFinalValue.sql: the overall workload figure of the seed's performance row.
SELECT workload AS "Workload:int" FROM performance;
