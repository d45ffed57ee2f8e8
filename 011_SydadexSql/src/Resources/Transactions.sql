-- Sydadex$Sessions
-- Una fila por sesión. Incluye el impacto total en el log sumando todas las BBDD tocadas.

SELECT
	es.session_id,
	es.status,
	tat.Name,
	er.command,           -- INSERT, SELECT, MERGE, BACKUP... el tipo de operación
    tst.transaction_id,
    CAST(CASE WHEN es.session_id = @@SPID THEN 1 ELSE 0 END AS bit) AS is_current_session, -- la sesión que hace la consulta, tenga o no transacción
    es.host_name,
    es.program_name,
    es.login_name,
    DB_NAME(COALESCE(er.database_id, es.database_id)) AS database_name,  -- BBDD activa del request o, si no tiene (inactiva con una transacción abierta), la de la sesión
    tat.transaction_begin_time                         AS started_at,
    DATEDIFF(SECOND, tat.transaction_begin_time, GETDATE()) AS open_seconds,
	
    tat.transaction_state,
    CASE tat.transaction_state
        WHEN 0 THEN 'Not completely initialized'
        WHEN 1 THEN 'Initialized but not started'
        WHEN 2 THEN 'Active'
        WHEN 3 THEN 'Ended (read-only, pending release)'
        WHEN 4 THEN 'Commit initiated (distributed)'
        WHEN 5 THEN 'Prepared, awaiting MSDTC resolution'
        WHEN 6 THEN 'Committed'
        WHEN 7 THEN 'Rolling back'
        WHEN 8 THEN 'Rolled back'
        ELSE        'Unknown'
    END                                                AS transaction_state_desc,

    tat.transaction_type,
    CASE tat.transaction_type
        WHEN 1 THEN 'Read/Write'
        WHEN 2 THEN 'Read-Only'
        WHEN 3 THEN 'System'
        WHEN 4 THEN 'Distributed'
        ELSE        'Unknown'
    END                                                AS transaction_type_desc,

    tdt.log_kb_used,
    tdt.log_records,

    CASE
        WHEN er.session_id IS NOT NULL THEN 'Active'
        ELSE 'Idle (open transaction)'
    END                                                AS session_status,

    er.start_time           request_start_time,           -- cuándo empezó el request actual
    er.total_elapsed_time / 1000.0 AS elapsed_seconds, -- total_elapsed_time está en milisegundos

    er.wait_type,
    er.wait_time / 1000.0                             AS wait_seconds,
    er.blocking_session_id,
	er.percent_complete,  -- Para BACKUP/RESTORE/DBCC/ROLLBACK muestra % real
	er.estimated_completion_time / 1000.0 AS estimated_remaining_seconds, -- solo cuando percent_complete > 0
	er.reads,             -- lecturas físicas acumuladas
	er.writes,            -- escrituras físicas acumuladas  
	er.logical_reads,     -- lecturas lógicas (buffer cache)
	er.row_count,         -- filas procesadas hasta ahora por el request

    er.statement_start_offset/2 + 1 start_offset,
    if(er.statement_end_offset=-1,DATALENGTH(st.text),er.statement_end_offset/2) - start_offset + 1   statement_length,
    SUBSTRING(st.text,start_offset,statement_length+1) AS current_statement,
	
		
		
    st.text                                            AS full_batch,
	

FROM sys.dm_exec_sessions es 
LEFT JOIN sys.dm_tran_session_transactions tst  using session_id
LEFT JOIN sys.dm_tran_active_transactions tat   using tst(transaction_id)
left  JOIN (
    SELECT
        transaction_id,
        SUM(database_transaction_log_bytes_used) / 1024.0 AS log_kb_used,
        SUM(database_transaction_log_record_count)         AS log_records
    FROM sys.dm_tran_database_transactions
    GROUP BY transaction_id
) tdt                                            using tst(transaction_id)
LEFT  JOIN sys.dm_exec_requests er               using session_id
OUTER APPLY sys.dm_exec_sql_text(er.sql_handle) st
WHERE     not (es.status='sleeping' AND tst.session_id IS NULL) -- Exlcuimos sesiones "sleeping" que no tienen transacción abierta
