Imports Sydadex.Sql

''' <summary>
''' Relays log messages from an engine action and its sub-actions to the registered handlers. It
''' tracks which actions it subscribed to so it can detach from them on refresh or dispose.
''' </summary>
Public Class LoggerObserver
    Implements IDisposable

    Private ReadOnly Handlers As New HashSet(Of NewLogMessageHandler)
    Private ReadOnly Action As EngineAction

    Private ReadOnly ActionsSubscribed As New HashSet(Of EngineAction) 'Se registra qué acciones tenemos subscritas, para poder limpiar

    Sub New(action As EngineAction)

        Me.Action = action
        RefreshSubscribedActions()

    End Sub

    ''' <summary>
    ''' Compares the wanted actions with the current ones. Stale actions are unsubscribed first,
    ''' and only actions not yet subscribed are added, so a refresh never attaches handlers
    ''' twice to one action.
    ''' </summary>
    Public Sub RefreshSubscribedActions()

        SyncLock ActionsSubscribed

            Dim shouldBeSubscribed = ActionsToSubscribe.ToList
            Dim shouldBeUnsubcribed = ActionsSubscribed.Where(Function(action) Not shouldBeSubscribed.Contains(action)).ToList

            shouldBeUnsubcribed.ForEach(Sub(a)
                                            UnsubsribeAction(a)
                                        End Sub)

            SubscribeActions(shouldBeSubscribed.Where(Function(action) Not ActionsSubscribed.Contains(action)))

        End SyncLock

    End Sub

    Private Sub SubscribeActions(actions As IEnumerable(Of EngineAction))
        actions.ForEach(Sub(a)
                            SubscribeAction(a)
                        End Sub)
    End Sub


    Private Sub ClearSubscriptions()
        For Each action As EngineAction In ActionsSubscribed
            UnsubsribeAction(action)
        Next
    End Sub

    ''' <summary>
    ''' When an action gains a sub-action, the new one is subscribed too, so its messages and
    ''' its own later sub-actions reach the handlers.
    ''' </summary>
    Private Sub OnActionNewSubActionAdded(action As EngineAction)
        SyncLock ActionsSubscribed
            SubscribeAction(action)
        End SyncLock
    End Sub

    Private Sub SubscribeAction(action As EngineAction)
        AddHandler action.Logger.NewLogMessage, AddressOf OnNewMessage
        AddHandler action.NewSubActionAdded, AddressOf OnActionNewSubActionAdded
        ActionsSubscribed.Add(action)
    End Sub

    Public ReadOnly Property HandlersCount As Integer
        Get
            Return Handlers.Count
        End Get
    End Property

    Private Sub UnsubsribeAction(action As EngineAction)

        RemoveHandler action.Logger.NewLogMessage, AddressOf OnNewMessage
        RemoveHandler action.NewSubActionAdded, AddressOf OnActionNewSubActionAdded
        ActionsSubscribed.Remove(action)

    End Sub

    Public Sub [AddHandler](handler As NewLogMessageHandler)
        Handlers.Add(handler)
    End Sub

    Public Sub [RemoveHandler](handler As NewLogMessageHandler)
        ' Removing a handler that was never added does nothing.
        If Handlers.Contains(handler) Then Handlers.Remove(handler)
    End Sub

    ''' <summary>
    ''' Handlers run over a copy of the set, so a handler may add or remove handlers while a
    ''' message is relayed.
    ''' </summary>
    Private Sub OnNewMessage(logMessage As LogMessage)

        'Lanzamos todos los handler registrados
        For Each handler In Handlers.ToList
            handler(logMessage)
        Next

    End Sub

    ''' <summary>
    ''' Always yields the root action first. Only when the root's sub-actions are loaded does it
    ''' also yield every loaded descendant. Branches whose sub-actions aren't loaded add
    ''' nothing.
    ''' </summary>
    Private Iterator Function ActionsToSubscribe() As IEnumerable(Of EngineAction)

        'Devolvemos la propia acción
        Yield Action

        If Action.AreSubActionsLoaded Then

            'Si ya tenemos cargadas todas las subcaciones, devolvemos todas recursivamente
            Dim allSubActions = Action.SubActions.AllRecursive(Function(a)
                                                                   If a.AreSubActionsLoaded Then
                                                                       Return a.SubActions
                                                                   Else
                                                                       Return {}
                                                                   End If
                                                               End Function).ToList()

            For Each subAction In allSubActions
                Yield subAction
            Next

            'Accedemos a la propiedad AllActions que busca acciones que no pertenecen a la estructura y no están cargadas y no previene
            'acciones duplicadas, por eso, sólo devolvemos las que no están en allSubActions
            For Each subAction In Action.AllActions.ToList
                ' Skips the root, already yielded first, and any action already yielded from
                ' the tree, so no action appears twice.
                If subAction IsNot Action AndAlso Not allSubActions.Contains(subAction) Then
                    Yield subAction
                End If
            Next

        End If

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Para detectar llamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Calls after the first do nothing.
        If Not Me.disposedValue Then
            If disposing Then

                ''Nos desubscribimos de todo 
                ClearSubscriptions()

                'Liberamos los handlers
                Handlers.Clear()

            End If

            disposedValue = True
        End If
    End Sub

    ' Código agregado para implementar correctamente el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
