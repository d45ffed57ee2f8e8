Imports Sydadex.Sql

''' <summary>Base de datos para datos de Calendar</summary>
Public Class CalendarDatabase
	Inherits Database

	''' <summary>
	''' Nueva base de datos para la gestión de datos de Calendar
	''' </summary>
	Public Sub New(ds As IDataSource)
		Connection = ds
	End Sub

	''' <summary>
	''' Writes the deploy row whose hash IsDataModelUpdated later compares against
	''' DatabaseType.DeployHash.
	''' </summary>
	<Initialize> Public Shared Sub InitializeDatabase(database As Database)
		Dim deploy = database.CreateEntity(Of CalendarDeploy)
		deploy.Date = Date.Now
		deploy.Version = EntryAssembly.AssemblyVersion.ToString
		deploy.DeployHash = DatabaseType.DeployHash
		deploy.AcceptChanges()
	End Sub

	''' <summary>Obtiene si los datos del modelo datos Calendar están al día con la última versión fija</summary>
	Public ReadOnly Property IsDataModelUpdated As Boolean
		Get
			' Newest deploy wins, and DeployCode breaks ties on equal dates. With no deploy rows
			' the hash is Nothing, so the model counts as outdated.
			Dim lastHash = [Try](Of String)(Function() GetEntities(Of CalendarDeploy)().OrderByDescending(Function(d) d.Date).ThenByDescending(Function(d) d.DeployCode).FirstOrDefault?.DeployHash, Nothing)
			Return lastHash IsNot Nothing AndAlso lastHash = DatabaseType.DeployHash
		End Get
	End Property

	Public Shared ReadOnly Property DatabaseType As DatabaseType
		Get
			Return CType(GetType(CalendarDatabase), DatabaseType)
		End Get
	End Property

	Public Function GetCalendarByName(name As String) As CalendarEntity
		' Quotes are doubled so the value stays inside the SQL literal. SingleOrDefault gives
		' Nothing on no match and throws on duplicates.
		Return GetEntities(Of CalendarEntity)($"Name='{name?.Replace("'", "''")}'").SingleOrDefault
	End Function

	Public Function GetCalendarBySecretKey(key As String) As CalendarEntity
		Return GetEntities(Of CalendarEntity)($"SecretKey='{key?.Replace("'", "''")}'").SingleOrDefault
	End Function

	Public Function GetCalendarByCalendarKey(key As String) As CalendarEntity
		' Key is bracketed because it is a reserved SQL word.
		Return GetEntities(Of CalendarEntity)($"[Key]='{key?.Replace("'", "''")}'").SingleOrDefault
	End Function
End Class
