SELECT
    er.blocking_session_id          AS blocker_session_id,
    es_blocker.login_name           AS blocker_login,
    es_blocker.host_name            AS blocker_host,
    es_blocker.program_name         AS blocker_program,
    CASE
        WHEN er_blocker.session_id IS NOT NULL THEN 'Active'
        ELSE 'Idle (open transaction)'
    END                             AS blocker_status,
    st_blocker.text                 AS blocker_sql,

    er.session_id                   AS blocked_session_id,
    es_blocked.login_name           AS blocked_login,
    es_blocked.host_name            AS blocked_host,
    DB_NAME(er.database_id)         AS database_name,
    er.wait_type,
    er.wait_time / 1000.0           AS wait_seconds,
    st_blocked.text                 AS blocked_sql

FROM sys.dm_exec_requests er
INNER JOIN sys.dm_exec_sessions es_blocker   ON er.blocking_session_id = es_blocker.session_id
INNER JOIN sys.dm_exec_sessions es_blocked   ON er.session_id          = es_blocked.session_id
LEFT  JOIN sys.dm_exec_requests er_blocker   ON er.blocking_session_id = er_blocker.session_id
OUTER APPLY sys.dm_exec_sql_text(er.sql_handle)         st_blocked
OUTER APPLY sys.dm_exec_sql_text(er_blocker.sql_handle) st_blocker

WHERE er.blocking_session_id > 0
