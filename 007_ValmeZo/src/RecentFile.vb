' Base type for an entry in a recent list, holding a location, a date and a pinned flag. Setting
' Date or Pinned raises an event so the owning RecentFileCollection can reposition the entry.
' ParentCollection is assigned by that collection and lets the entry remove itself. Getting the
' underlying object first goes through PuedeObtenerReciente, which either allows the load or
' removes the entry and throws.
Imports Sydadex.Sql

Public MustInherit Class RecentFile
    Implements IRecentFile

    Public Delegate Sub AncladoCambiadoEventHandler(ar As RecentFile)
    Public Delegate Sub FechaCambiadaEventHandler(ar As RecentFile)

    Public Event AncladoCambiado As AncladoCambiadoEventHandler
    Public Event FechaCambiada As FechaCambiadaEventHandler

    ''' <summary>
    ''' Set by RecentFileCollection.InsertItem; while it is Nothing, Remove does nothing.
    ''' </summary>
    Public ParentCollection As IList

    Protected MustOverride Function ObjetoReciente() As Object

    Public Overridable ReadOnly Property DisplayPath As String
        Get
            Return Location?.Localizator
        End Get
    End Property

    Public Property Location As ILocation Implements IRecentFile.Location
    Public ReadOnly Property IsRemote As Boolean
        Get
            ' Location must be non-Nothing here, unlike DisplayPath and Nombre, which use `?.`.
            Return Not Location.IsLocal()
        End Get
    End Property

    Private _Fecha As Date
    Public Property [Date] As Date Implements IRecentFile.Date
        Get
            Return _Fecha
        End Get
        Set(value As Date)
            _Fecha = value
            ' Raised on every assignment, even of the same value; the collection re-sorts unpinned
            ' entries in response.
            RaiseEvent FechaCambiada(Me)
        End Set
    End Property

    Private _Anclado As Boolean
    Public Property Pinned As Boolean Implements IRecentFile.Pinned
        Get
            Return _Anclado
        End Get
        Set(value As Boolean)
            _Anclado = value
            ' The collection moves the entry between its pinned and unpinned sections in response.
            RaiseEvent AncladoCambiado(Me)
        End Set
    End Property

    Public Overridable ReadOnly Property Nombre As String
        Get
            Return Location?.Name()
        End Get
    End Property

    ''' <summary>
    ''' Returns a reason to drop the entry, or Nothing to keep it. The base version only checks that
    ''' the location exists, and overrides can add checks.
    ''' </summary>
    Protected Overridable Function RazonesBorrar() As String

        If Not Location.Exists Then
            Return String.Format(Language.Literals.FileNotFoundParameter, Location.Localizator)
        Else
            Return Nothing
        End If

    End Function

    Private Function PuedeObtenerReciente() As Boolean
        ' Holding Control means the user is asking to remove the entry, so RazonesBorrar is not
        ' consulted.
        Dim controlPulsado = Device.IsControlKeyDown
        Dim borrar = False
        Dim razonesARetornar = Language.Literals.FileRemovedFromRecentList
        If controlPulsado Then
            borrar = True
        Else
            Dim razones = RazonesBorrar()
            If Not String.IsNullOrEmpty(razones) Then
                borrar = True
                ' The specific reason comes first, then a newline, then the generic
                ' removed-from-list message.
                razonesARetornar = $"{razones}{vbNewLine}{razonesARetornar}"
            End If
        End If

        'borrar=true --> Borramos
        If Not borrar Then
            Return True
        Else
            ' The entry leaves its parent before the throw, so the caller sees the exception after
            ' the list has already changed. The two exception types let the caller tell a
            ' Control-key request from a failed check.
            Remove()
            If controlPulsado Then
                'Tiene mas sentido que lo borre el solo a que lo meta en la papelera. Muy comodo no

                Throw New DeleteRecentPetitionException(razonesARetornar) 'Para que lo gestione el consumidor y obre en consecuencia

            Else
                Throw New Exception(razonesARetornar) 'Para que lo gestione el consumidor y obre en consecuencia
            End If
        End If

    End Function

    Public Sub Remove()
        If ParentCollection IsNot Nothing AndAlso ParentCollection.Contains(Me) Then
            ParentCollection.Remove(Me)
        End If
    End Sub

    ''' <summary>
    ''' PuedeObtenerReciente either returns True or throws, so this returns the loaded object or
    ''' propagates that exception.
    ''' </summary>
    Public Function ObtenerObjetoReciente() As Object
        If PuedeObtenerReciente() Then
            Return ObjetoReciente()
        Else
            Return Nothing
        End If
    End Function

    Protected Overridable Async Function ObjetoRecienteAsync(token As Threading.CancellationToken) As Task(Of Object)
        ' Runs the synchronous ObjetoReciente on the thread pool; the token only stops it from
        ' starting if already cancelled.
        Return Await Task.Run(Function() ObjetoReciente(), token)
    End Function

    Public Async Function ObtenerObjetoRecienteAsync(token As Threading.CancellationToken) As Task(Of Object)
        ' The check, including the Control-key read and any removal, runs synchronously before the
        ' first await.
        If PuedeObtenerReciente() Then
            Return Await ObjetoRecienteAsync(token)
        Else
            Return Nothing
        End If
    End Function


End Class
