Imports Sydadex.Sql

''' <summary>
''' Attributes declare the columns. Lookups by Name and Key expect each value to match at most one
''' row.
''' </summary>
Public Interface ICalendarEntity
	''' <summary>ID del calendario</summary>
	<PrimaryKey, IsRequired> Property CalendarId As Integer

	''' <summary>Nombre del calendario</summary>
	<IsRequired> Property Name As String
	''' <summary>Clave de acceso al calendario (Clave pública)</summary>
	<IsRequired> Property [Key] As String

	''' <summary>Descripción del calendario</summary>
	<IsRequired, DefaultValue("")> Property Description As String
	''' <summary>Fecha de creación del calendario</summary>
	<DefaultValue(GetType(Date), "Date.Now")> Property CreationDate As Date?
End Interface
