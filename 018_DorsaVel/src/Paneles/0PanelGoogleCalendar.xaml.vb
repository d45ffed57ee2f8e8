' Settings panel for choosing a Google Calendar. On construction it loads the calendar list
' through the shared DralaZa.GoogleCalendar token and preselects the entry whose ID matches the
' given calendar. It also wires commands to open that calendar in a browser and to replace or
' delete the token, and each token change reloads the list. Saving is refused until a calendar is
' selected, and the selected entry's ID is exposed as CalendarID.
Imports Google.Apis.Calendar.v3.Data
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles

    Public Class PanelGoogleCalendar
        Inherits PanelBase

        ''' <summary>
        ''' The list must be loaded before the lookup. With no token the list is empty, so
        ''' SelectedCalendar stays Nothing and the open command is disabled.
        ''' </summary>
        Sub New(calendar As Common.IGoogleCalendar)
            UpdateCalendarList()
            SelectedCalendar = CalendarList.FirstOrDefault(Function(cal) cal?.Id = calendar.CalendarID)
            OpenCalendarCommand = New Comando("Open in Browser", Sub() CalendarUri.Start(), Function() SelectedCalendar IsNot Nothing)
            ChangeAccesTokenCommand = New Comando("Change Token", Sub() ChangeAccesToken())
            DeleteAccessTokenCommand = New Comando("Delete Token", Sub() DeleteAccessToken())
        End Sub

        <ModelProperty>
        Public ReadOnly Property CalendarID As String
            Get
                Return SelectedCalendar?.Id
            End Get
        End Property

        Public ReadOnly Property AccessToken As String
            Get
                Return DralaZa.GoogleCalendar.CurrentAccessToken
            End Get
        End Property

        Public ReadOnly Property TokenGenerationDate As Date
            Get
                Return DralaZa.GoogleCalendar.CurrentTokenGenerationDate
            End Get
        End Property

        ''' <summary>
        ''' Embeds the selected calendar's ID, query-encoded, into the calendar web address. Returns
        ''' Nothing when no calendar is selected.
        ''' </summary>
        Public ReadOnly Property CalendarUri As Uri
            Get
                If SelectedCalendar IsNot Nothing Then
                    Return String.Format("https://calendar.google.com/calendar/embed?src={0}", SelectedCalendar.Id.UrlQueryParameterEncode).ToUri
                End If
                Return Nothing
            End Get
        End Property

        Public Property SelectedCalendar As CalendarListEntry

        Private _CalendarList As IEnumerable(Of CalendarListEntry)
        Public Property CalendarList As IEnumerable(Of CalendarListEntry)
            Get
                Return _CalendarList
            End Get
            Set(value As IEnumerable(Of CalendarListEntry))
                _CalendarList = value
            End Set
        End Property

        ''' <summary>
        ''' Without a token, no service is created and the list is set to empty. Otherwise the
        ''' account's calendar list request is executed synchronously and its items are used.
        ''' </summary>
        Private Sub UpdateCalendarList()
            If AccessToken.IsNullOrEmpty Then
                CalendarList = {}
            Else
                CalendarList = DralaZa.GoogleCalendar.CreateCalendarService.CalendarList.List().Execute.Items
            End If
        End Sub

        Public ReadOnly Property OpenCalendarCommand As Comando

        Public ReadOnly Property ChangeAccesTokenCommand As Comando

        ''' <summary>
        ''' Reloads the list so it reflects the newly issued token.
        ''' </summary>
        Private Sub ChangeAccesToken()
            DralaZa.GoogleCalendar.CreateNewToken()
            UpdateCalendarList()
        End Sub

        Public ReadOnly Property DeleteAccessTokenCommand As Comando

        ''' <summary>
        ''' After deletion the token is expected to be empty, so the reload would set an empty list
        ''' without calling the service.
        ''' </summary>
        Private Sub DeleteAccessToken()
            DralaZa.GoogleCalendar.DeleteCurrentToken()
            UpdateCalendarList()
        End Sub

        ''' <summary>
        ''' Shows a message and returns False, so the base save does not run while no calendar is
        ''' chosen.
        ''' </summary>
        Public Overrides Function GuardarCambios() As Boolean
            If CalendarID.IsNullOrEmpty Then
                Common.UserInteraction.Box(Common.Language.Literals.ACalendarMustBeSelected)
                Return False
            Else
                Return MyBase.GuardarCambios
            End If
        End Function

        ''' <summary>
        ''' Wraps a new panel in a window and returns MostrarVentana's result.
        ''' </summary>
        Public Shared Function Show(calendar As Common.IGoogleCalendar) As Boolean
            Return MostrarVentana(New PanelGoogleCalendar(calendar))
        End Function

    End Class

End Namespace
