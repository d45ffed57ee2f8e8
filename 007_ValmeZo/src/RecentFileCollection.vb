' Observable list that keeps pinned entries first, in pinning order, followed by unpinned entries
' sorted newest first by Date. PinnedCollection and UnpinnedCollection mirror those two sections.
' Insertion ignores the requested index and computes the position itself. Handlers on each entry's
' events move it when Pinned or Date changes, and they are detached on removal. FindRecentFile
' looks up or creates the entry for a location and stamps it with the current time.
Imports Sydadex.Sql

Public Class RecentFileCollection(Of T As RecentFile)
    Inherits ObjectModel.ObservableCollection(Of T)
    Implements IRecentFileCollection

    ''' <summary>
    ''' A main-list index equals the pinned count plus the entry's index in UnpinnedCollection, and
    ''' every move below relies on this.
    ''' </summary>
    Public ReadOnly Property PinnedCollection As New ObjectModel.ObservableCollection(Of T)
    Public ReadOnly Property UnpinnedCollection As New ObjectModel.ObservableCollection(Of T)

    Private ReadOnly Property Pinned As IEnumerable Implements IRecentFileCollection.Pinned
        Get
            Return PinnedCollection
        End Get
    End Property

    Private ReadOnly Property Unpinned As IEnumerable Implements IRecentFileCollection.Unpinned
        Get
            Return UnpinnedCollection
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(items As IEnumerable(Of T))
        ' Each item goes through InsertItem, so the input order does not decide the position of
        ' unpinned items.
        items.ForEach(AddressOf Add)
    End Sub

    ''' <summary>
    ''' The index argument is ignored so that the ordering rules always hold.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As T)
        If item.Pinned Then
            MyBase.InsertItem(PinnedCollection.Count, item)
            PinnedCollection.Add(item)
        Else
            Dim ord = OrdenEnNoAnclados(item)
            ' For example, with 2 pinned entries and a new unpinned entry newer than all others,
            ' ord is 0 and the main index is 2.
            MyBase.InsertItem(PinnedCollection.Count + ord, item)
            UnpinnedCollection.Insert(ord, item)
        End If
        ' Remove on the entry uses this back-reference.
        item.ParentCollection = Me

        AddHandler CType(item, RecentFile).AncladoCambiado, AddressOf OnRecienteAncladoCambiado
        AddHandler CType(item, RecentFile).FechaCambiada, AddressOf OnRecienteFechaCambiada
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        ' Pinned is read at removal time to choose which section list to update.
        Dim ar = Item(index)
        MyBase.RemoveItem(index)
        If ar.Pinned Then
            PinnedCollection.Remove(ar)
        Else
            UnpinnedCollection.Remove(ar)
        End If
        RemoveHandler CType(ar, RecentFile).AncladoCambiado, AddressOf OnRecienteAncladoCambiado
        RemoveHandler CType(ar, RecentFile).FechaCambiada, AddressOf OnRecienteFechaCambiada
    End Sub

    Private Sub OnRecienteAncladoCambiado(ar As RecentFile)
        Dim indexAntiguo = IndexOf(ar)
        If ar.Pinned Then
            ' With 3 pinned entries, an entry at index 5 moves to index 3, the end of the pinned
            ' section, before the pinned count grows.
            Move(indexAntiguo, PinnedCollection.Count)
            UnpinnedCollection.Remove(ar)
            PinnedCollection.Add(ar)
            'Si lo ha anclado sólo tenemos que añadirlo al final
        Else
            'Si lo ha desanclado tenemos que desenclarlo sabiendo que al ser inespecífio
            'de que fecha es el más reciente.
            PinnedCollection.Remove(ar)
            Dim ord = OrdenEnNoAnclados(ar)
            UnpinnedCollection.Insert(ord, ar)
            Move(indexAntiguo, PinnedCollection.Count + ord)
        End If
    End Sub

    Private Function OrdenEnNoAnclados(ar As RecentFile) As Integer
        ' Adds the entry to a copy if it is absent, then sorts newest first. For unpinned entries
        ' aged 2, 6 and 10 days, an entry aged 4 days ranks 1.
        Dim rarotemp = UnpinnedCollection.ToList
        If Not rarotemp.Contains(ar) Then rarotemp.Add(ar)
        Dim solosfecha = rarotemp.OrderByDescending(Function(item) item.Date).ToList
        Return solosfecha.IndexOf(ar)
    End Function

    Private Sub OnRecienteFechaCambiada(ar As RecentFile)
        ' Pinned entries keep their place when their date changes.
        If Not ar.Pinned Then
            Dim ord = OrdenEnNoAnclados(ar)
            UnpinnedCollection.Move(UnpinnedCollection.IndexOf(ar), ord)
            Move(IndexOf(ar), PinnedCollection.Count + ord)
        End If
    End Sub

    Public Function FindRecentFile(location As ILocation, writeInWindowsRecentFiles As Boolean) As T
        ' The first entry whose location matches is reused.
        Dim ar As RecentFile = Where(Function(r) r.Location.IsSameLocation(location)).FirstOrDefault
        If ar Is Nothing Then
            ar = Create(GetType(T), Nothing)
            ar.Location = location
            ' While testing, a new entry is returned but not stored, so it has no parent and no
            ' handlers.
            If Not CurrentDomain.IsTesting Then Add(ar)
            If writeInWindowsRecentFiles Then
                ' The shell recent-documents call happens only for newly created entries.
                SHAddToRecentDocs(ShellAddToRecentDocsFlags.Path, location.Localizator)
            End If
        End If
        ' Setting the date on an existing unpinned entry raises FechaCambiada, which moves it to
        ' the top of the unpinned section.
        ar.Date = Date.Now

        Return ar
    End Function
End Class
