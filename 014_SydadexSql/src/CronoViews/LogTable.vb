' Names a log table by schema and table, then ten Audit...Column entries, with values running 0 to
' 11.
Namespace CronoViews

	Public Enum LogTable
		SchemaName
		TableName
		AuditIdColumn
		AuditParentIdColumn
		AuditRootIdColumn
		AuditStartDateColumn
		AuditEndDateColumn
		AuditDescriptionColumn
		AuditRowsCountColumn
		AuditMessageErrorColumn
		AuditUserColumn
		AuditSpidColumn
	End Enum
End Namespace
