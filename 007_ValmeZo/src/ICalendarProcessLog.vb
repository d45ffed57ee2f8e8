Imports Sydadex.Sql

''' <summary>Logs de procesos de Calendar</summary>
Public Interface ICalendarProcessLog
	''' <summary>Id del proceso</summary>
	<PrimaryKey, IsRequired> Property ProcessId As Integer
	''' <summary>Fecha del proceso</summary>
	<IsRequired> Property [Date] As Date
	''' <summary>Pendientes iniciales</summary>
	<IsRequired> Property InitiallyPending As Integer
	''' <summary>Descargados</summary>
	<IsRequired> Property Downloaded As Integer
	''' <summary>Procesados</summary>
	<IsRequired> Property Processed As Integer
	''' <summary>No procesados</summary>
	<IsRequired> Property NotProcessed As Integer
	''' <summary>Pendientes</summary>
	<IsRequired> Property Pending As Integer
	''' <summary>Si hay error</summary>
	<IsRequired> Property IsError As Boolean
	''' <summary>Razón del error</summary>
	<IsRequired> Property ExceptionMessage As String
	''' <summary>Duración en milisegundos</summary>
	<IsRequired> Property MsDuration As Integer
End Interface
