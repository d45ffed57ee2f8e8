-- Sydadex$WaitStats
-- Acumulado desde el último reinicio del servicio SQL Server.
-- Excluye waits benignos de sistema que generan ruido.

SELECT
    wait_type,
    waiting_tasks_count                         AS tasks_count,
    wait_time_ms / 1000.0                       AS wait_seconds,
    max_wait_time_ms / 1000.0                   AS max_wait_seconds,
    (wait_time_ms - signal_wait_time_ms) / 1000.0  AS resource_wait_seconds,
    signal_wait_time_ms / 1000.0                AS signal_wait_seconds,
    wait_time_ms * 100.0 
        / SUM(wait_time_ms) OVER ()             AS pct_total

FROM sys.dm_os_wait_stats

WHERE wait_type NOT IN (
    'SLEEP_TASK','BROKER_TO_FLUSH','BROKER_TASK_STOP','CLR_AUTO_EVENT',
    'DISPATCHER_QUEUE_SEMAPHORE','FT_IFTS_SCHEDULER_IDLE_WAIT',
    'HADR_FILESTREAM_IOMGR_IOCOMPLETION','HADR_WORK_QUEUE',
    'LAZYWRITER_SLEEP','LOGMGR_QUEUE','ONDEMAND_TASK_QUEUE',
    'REQUEST_FOR_DEADLOCK_SEARCH','RESOURCE_QUEUE','SERVER_IDLE_CHECK',
    'SLEEP_DBSTARTUP','SLEEP_DCOMSTARTUP','SLEEP_MASTERDBREADY',
    'SLEEP_MASTERMDREADY','SLEEP_MASTERUPGRADED','SLEEP_MSDBSTARTUP',
    'SLEEP_SYSTEMTASK','SLEEP_TEMPDBSTARTUP','SNI_HTTP_ACCEPT',
    'SP_SERVER_DIAGNOSTICS_SLEEP','SQLTRACE_BUFFER_FLUSH',
    'SQLTRACE_INCREMENTAL_FLUSH_SLEEP','WAITFOR','XE_DISPATCHER_WAIT',
    'XE_TIMER_EVENT','BROKER_EVENTHANDLER','CHECKPOINT_QUEUE',
    'DBMIRROR_EVENTS_QUEUE','SQLTRACE_BUFFER_FLUSH','WAIT_XTP_OFFLINE_CKPT_NEW_LOG'
)

ORDER BY wait_time_ms DESC
