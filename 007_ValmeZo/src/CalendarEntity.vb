' Calendar entity that fetches its own events: lookups by code or id load the found event's
' sub-items, and ChildrenEvents merges stored child rows with unsaved linked additions, which
' MainEvents narrows to top-level events.
Imports Sydadex.Sql

Public Class CalendarEntity
	Inherits Entity
	Implements ICalendarEntity

	Public Property CalendarId As Integer Implements ICalendarEntity.CalendarId
	Public Property Name As String Implements ICalendarEntity.Name
	Public Property [Key] As String Implements ICalendarEntity.Key
	Public Property Description As String Implements ICalendarEntity.Description
	Public Property CreationDate As Date? Implements ICalendarEntity.CreationDate

	Public Function GetEventByCode(eventCode As String) As EventEntity
		' Quotes are doubled to keep eventCode inside the SQL literal, and SingleOrDefault yields
		' Nothing when no event matches, so ReadSubItems is then skipped.
		Dim ev = Database.GetEntities(Of EventEntity)($"CalendarId={CalendarId} AND EventCode='{eventCode?.Replace("'", "''")}'").SingleOrDefault
		ev?.ReadSubItems()
		Return ev
	End Function

	Public Function GetEventById(eventId As Integer) As EventEntity
		Dim ev = Database.GetEntities(Of EventEntity)($"CalendarId={CalendarId} AND EventId={eventId}").SingleOrDefault
		ev?.ReadSubItems()
		Return ev
	End Function

	Public ReadOnly Property MainEvents As IEnumerable(Of EventEntity)
		Get
			' The SQL filter reaches only stored rows, so the Where also drops unsaved events that
			' have a parent.
			Return ChildrenEvents("ParentEventCode IS NULL").Where(Function(e) e.ParentEventCode Is Nothing).ToList
		End Get
	End Property

	Public Iterator Function ChildrenEvents(filter As String) As IEnumerable(Of EventEntity)
		Dim relation = ChildRelation(Of EventEntity)()

		For Each child In DbChildren(relation, filter)
			Yield CType(child, EventEntity)
		Next

		' Unsaved added entities are searched in memory because the database query cannot return
		' them.
		Dim createdChildren = Database.Entities.Where(Function(entity) entity.GetType Is EntityType And entity.IsAdded).ToList
		For Each child In createdChildren
			If child.ForeignEntities.Contains(Me) Then Yield CType(child, EventEntity)
		Next
	End Function
End Class
