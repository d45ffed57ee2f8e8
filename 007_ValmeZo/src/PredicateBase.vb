' Defines the predicate model: an abstract predicate with observable settings, an abstract
' multi-predicate that owns a collection of child predicates, the observable collection that links
' children to it, and a predicate built from expression text. Property setters and expression
' changes go through LanzarSolicitudActualizar, which raises RequestUpdateEvent at once or,
' between BeginUpdate and EndUpdate, defers it into one event. PredicateCollection sets each
' child's Padre and ParentExpression on insert and hooks the child's RequestUpdateEvent. Those
' requests and the collection's own CollectionChanged both come out as SolicitudActualizarEvent.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports Sydadex.Sql

Public MustInherit Class PredicateBase
    Inherits SydadexExpression
    Implements IQueryPredicateBase, IActualizador

#Region "Propiedades"
    ''' <summary>
    ''' ShortReadableString returns Name whenever it is non-empty, so renaming also notifies that
    ''' property.
    ''' </summary>
    Public Property Name As String Implements IQueryPredicateBase.Name ' Usda el predicado multiproposito
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            RaisePropertyChanged(NameOf(Name))
            RaisePropertyChanged(NameOf(ShortReadableString))
        End Set
    End Property
    Private _Name As String
    Public Property EditView As PredicateEditView = PredicateEditView.Auto ' Usado por predicado multiproposito
    Protected Overrides ReadOnly Property RecalculateCatalogOnParentChanged As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' No equality check here: every assignment notifies and requests an update, even with the same
    ''' value.
    ''' </summary>
    Public Property IsEnabled As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(value As Boolean)
            _IsEnabled = value
            RaisePropertyChanged(NameOf(IsEnabled))
            LanzarSolicitudActualizar(Me, EventArgs.Empty)
        End Set
    End Property
    Private _IsEnabled As Boolean = True ' Usado por predicado multiproposito

    Public Property IsInverted As Boolean
        Get
            Return _IsInverted
        End Get
        Set(value As Boolean)
            ' Inversion changes the generated text (see AddInvertedIconIfNeeded), hence the extra
            ' notifications for both readable strings.
            _IsInverted = value
            RaisePropertyChanged(NameOf(IsInverted))
            RaisePropertyChanged(NameOf(ReadableString))
            RaisePropertyChanged(NameOf(ShortReadableString))
            LanzarSolicitudActualizar(Me, EventArgs.Empty)
        End Set
    End Property
    Private _IsInverted As Boolean = False
    Property SheetFilterMode As SheetFilterMode
        Get
            Return _SheetFilterMode
        End Get
        Set(value As SheetFilterMode)
            _SheetFilterMode = value
            RaisePropertyChanged(NameOf(SheetFilterMode))
        End Set
    End Property
    Private _SheetFilterMode As SheetFilterMode
    ''' <summary>
    ''' A non-null sequence is copied with ToList and switches the mode to NotGlobal; Nothing
    ''' switches it to Global. The mode is set before the list is stored, so its PropertyChanged
    ''' fires while the old list is still in place.
    ''' </summary>
    Property SheetsFiltered As IEnumerable(Of String) ' Sin estado en la base de datos, se necesita para lanzar la actualización
        Get
            Return _SheetsFiltered
        End Get
        Set(value As IEnumerable(Of String))
            If value IsNot Nothing Then
                value = value.ToList()
                SheetFilterMode = SheetFilterMode.NotGlobal
            Else
                SheetFilterMode = SheetFilterMode.Global
            End If
            _SheetsFiltered = value
            RaisePropertyChanged(NameOf(SheetsFiltered))

            LanzarSolicitudActualizar(Me, EventArgs.Empty)
        End Set
    End Property
    Private _SheetsFiltered As IEnumerable(Of String)
    Public Property PanelFilterMode As PanelFilterMode
        Get
            Return _PanelFilterMode
        End Get
        Set(value As PanelFilterMode)
            ' Unlike the other setters, this one does nothing when the value is unchanged.
            If value <> _PanelFilterMode Then
                _PanelFilterMode = value
                RaisePropertyChanged(NameOf(PanelFilterMode))
                LanzarSolicitudActualizar(Me, EventArgs.Empty)
            End If
        End Set
    End Property
    Private _PanelFilterMode As PanelFilterMode

    ''' <summary>
    ''' A disabled predicate never propagates, whatever its panel mode.
    ''' </summary>
    Friend ReadOnly Property PropagateFilterToNextPanels As Boolean
        Get
            Return IsEnabled AndAlso PanelFilterMode = PanelFilterMode.NextPanels
        End Get
    End Property

    Public ReadOnly Property ReadableString As String Implements IQueryPredicateBase.ReadableString ' Usada por el predicado multiproposito
        Get
            Return ToReadableString()
        End Get
    End Property
    Public Overridable ReadOnly Property ShortReadableString As String Implements IQueryPredicateBase.ShortReadableString ' Usada por el predicado multiproposito
        Get
            If Name.IsNotNullOrEmpty Then
                Return Name
            Else
                Return ToShortReadableString()
            End If
        End Get
    End Property

#End Region


#Region "Comunicación"
    Public Property DrillItemGuid As String
    ''' <summary>
    ''' AndAlso binds tighter than OrElse: true when the parent is not a predicate, or when the
    ''' parent is a MultiPredicate whose own parent is not a predicate. A child of a top-level
    ''' MultiPredicate counts as first level, but a child of a MultiPredicate nested in another
    ''' predicate does not.
    ''' </summary>
    Public ReadOnly Property IsFirstLevelFilter As Boolean
        Get
            Return TypeOf ParentExpression IsNot PredicateBase OrElse TypeOf ParentExpression Is MultiPredicate AndAlso TryCast(ParentExpression.Cast(Of MultiPredicate).ParentExpression, PredicateBase) Is Nothing
        End Get
    End Property
    Public Event RequestUpdateEvent As EventHandler Implements IActualizador.RequestUpdateEvent
    ''' <summary>
    ''' While an update is open, any number of requests collapse into one flag that EndUpdate
    ''' replays.
    ''' </summary>
    Protected Sub LanzarSolicitudActualizar(sender As Object, e As EventArgs)
        If Not _IsBeingUpdated Then
            RaiseEvent RequestUpdateEvent(sender, e)
        Else
            _RaiseUpdatedOnEndUpdate = True
        End If

    End Sub
    Private _RaiseUpdatedOnEndUpdate As Boolean
    Private _IsBeingUpdated As Boolean

    ''' <summary>
    ''' This is a flag, not a counter, so nested Begin/End pairs end batching at the first
    ''' EndUpdate.
    ''' </summary>
    Sub BeginUpdate()
        _IsBeingUpdated = True
    End Sub
    ''' <summary>
    ''' The flag is cleared before replaying so the call is not deferred again. The replayed event
    ''' always carries Me and EventArgs.Empty, not the original sender.
    ''' </summary>
    Sub EndUpdate()
        _IsBeingUpdated = False
        If _RaiseUpdatedOnEndUpdate Then
            _RaiseUpdatedOnEndUpdate = False
            LanzarSolicitudActualizar(Me, EventArgs.Empty)
        End If
    End Sub
    Public Sub NotifySomePropertiesMightHaveChanges(sender As Object, e As EventArgs) Implements IQueryPredicateBase.NotifySomePropertiesMightHaveChanges ' State usado por el predicado multiproposito
        ' A null property name tells INotifyPropertyChanged listeners that all properties may have
        ' changed.
        RaisePropertyChanged(Nothing)
        LanzarSolicitudActualizar(sender, e)
    End Sub

    ''' <summary>
    ''' Changes made while UpdatingValue is set do not produce update requests.
    ''' </summary>
    Protected Overrides Sub RaiseExpressionChanged(sender As Object, e As EventArgs)
        If UpdatingValue Then Return
        LanzarSolicitudActualizar(sender, e)
    End Sub
    Protected Overrides Sub RaiseExpressionChanged()
        If UpdatingValue Then Return
        LanzarSolicitudActualizar(Me, EventArgs.Empty)
    End Sub
#End Region

#Region "Métodos"
    Protected Function AddInvertedIconIfNeeded(text As String) As String
        If IsInverted Then
            Return $"➖ {text}"
        Else
            Return text
        End If
    End Function
    ''' <summary>
    ''' Inversion is checked first, so an inverted multi-predicate gets the if(...)=NO form and no
    ''' parentheses. A multi-predicate with two or more children is put on a new line, parenthesized
    ''' and indented. One child or a plain predicate returns the text unchanged.
    ''' </summary>
    Public Function RenreVoWithParentesisIfNeeded() As String
        Dim text = Me.RenreVo

        If IsInverted Then
            Return $"if({text})=NO"

        ElseIf TypeOf Me Is MultiPredicateBase AndAlso DirectCast(Me, MultiPredicateBase).Predicados.Count > 1 Then
            Return $"{vbCrLf}{text.Entreparentesis().Tabulado}"

        Else
            Return text
        End If
    End Function
    ''' <summary>
    ''' The business item's tooltip wins only when the item is a filter and its text is non-empty.
    ''' Otherwise the readable string is used, and holding Control appends the expression text after
    ''' a blank line.
    ''' </summary>
    Public Function GetToolTip() As String Implements IQueryPredicateBase.GetToolTip
        Dim toolTipText As String = Nothing
        If BusinessItem IsNot Nothing AndAlso BusinessItem.EsFiltro Then
            toolTipText = BusinessItem.GetToolTip
        End If

        If toolTipText.IsNullOrEmpty Then
            toolTipText = ReadableString
            If Device.IsControlKeyDown Then

                toolTipText = (toolTipText.EmptyStringIfNull & vbCrLf & vbCrLf & Me.RenreVoWithoutUnnecessaryGuids).TrimAllWhitespace
            End If
        End If
        Return toolTipText
    End Function
    ''' <summary>
    ''' Only language changes of this predicate's own catalog refresh the readable strings.
    ''' </summary>
    Public Sub OnCatalogLanuageChanged(cat As ICommonCatalog, lang As Languages)
        If cat Is Catalog Then
            RaisePropertyChanged(NameOf(ReadableString))
            RaisePropertyChanged(NameOf(ShortReadableString))
        End If
    End Sub
    Public Overridable Function ShortStringForColumnName(localized As Boolean) As String
        Return ToShortReadableString(localized)
    End Function
#End Region
#Region "IQueryPredicateBase"
    ''' <summary>
    ''' Global mode matches any sheet. Otherwise the sheet's Guid, as a string, must be in
    ''' SheetsFiltered. The Boolean result is returned boxed as Object.
    ''' </summary>
    Public Function AppliesTo(sheet As ISheet) As Object Implements IQueryPredicateBase.AppliesTo
        Return SheetFilterMode = SheetFilterMode.Global OrElse
            SheetsFiltered.EmptyIfNull.Contains(CStr(sheet?.Guid))
    End Function

    ''' <summary>
    ''' RemoveItem in the owning collection clears Padre and unhooks the event. This is a no-op when
    ''' the predicate has no owner.
    ''' </summary>
    Public Sub Delete() Implements IQueryPredicateBase.Delete
        Padre?.Remove(Me)
    End Sub
    ''' <summary>
    ''' Set and cleared only by PredicateCollection when it subscribes or unsubscribes this
    ''' predicate.
    ''' </summary>
    Public Padre As PredicateCollection
#End Region
End Class

<SerializationPriority(SerializationPriorities.MultiPredicate)>
Public MustInherit Class MultiPredicateBase
    Inherits PredicateBase
    Implements IQueryMultiPredicate


#Region "Propiedades"
    Public Property UnionType As TiposUnionFiltros Implements IQueryMultiPredicate.UnionType
        Get
            Return _TipoFiltro
        End Get
        Set(value As TiposUnionFiltros)
            _TipoFiltro = value
            ' The change is announced under the name "TipoFiltro", not "UnionType".
            RaisePropertyChanged("TipoFiltro")
        End Set
    End Property
    Private _TipoFiltro As TiposUnionFiltros
    ''' <summary>
    ''' The getter returns the live collection. The setter casts each item to PredicateBase, so an
    ''' item of another type throws InvalidCastException during the replace.
    ''' </summary>
    Public Property SubPredicates As IEnumerable(Of IQueryPredicateBase) Implements IQueryMultiPredicate.SubPredicates
        Get
            Return Predicados
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            Predicados.ReplacePredicates(value.Cast(Of PredicateBase))
        End Set
    End Property

    Public ReadOnly Property Predicados As PredicateCollection
        Get
            Return _Predicados
        End Get
    End Property
    Protected _Predicados As PredicateCollection

#End Region

#Region "Métodos"
    ''' <summary>
    ''' Children are moved to the new catalog along with this predicate.
    ''' </summary>
    Protected Overrides Sub ProcessNewCatalog(newCatalog As ICommonCatalog)
        MyBase.ProcessNewCatalog(newCatalog)
        Predicados.ForEach(Sub(p) p.ChangeCatalog(newCatalog))
    End Sub

    ''' <summary>
    ''' Wrapped in BeginUpdate/EndUpdate so child update requests raised during the replace become
    ''' at most one request. A multi-predicate source gives its union type and its child instances,
    ''' which get re-parented here. A Predicate becomes the single child with the default union
    ''' type. Another predicate expression takes Or or And from IsMultiPredicateOr. Any other input
    ''' leaves the state unchanged.
    ''' </summary>
    Public Sub UpdateMultiPredicate(predicate As IExpression)
        BeginUpdate()
        If predicate Is Nothing Then
            UnionType = Nothing
            Predicados.Clear()
        ElseIf TypeOf predicate Is MultiPredicateBase Then
            UnionType = DirectCast(predicate, MultiPredicateBase).UnionType
            Predicados.ReplacePredicates(DirectCast(predicate, MultiPredicateBase).Predicados)
        ElseIf TypeOf predicate Is Predicate Then
            UnionType = Nothing
            Predicados.ReplacePredicates(predicate)
        ElseIf predicate.IsPredicate Then
            UnionType = If(predicate.IsMultiPredicateOr, TiposUnionFiltros.Or, TiposUnionFiltros.And)
            Predicados.ReplacePredicates(predicate)
        End If
        EndUpdate()
    End Sub
    ''' <summary>
    ''' Children are replaced by whatever the subclass's AddPredicate builds from the business item.
    ''' </summary>
    Public Sub UpdateMultiPredicate(predicate As ICommonBusinessItem)
        BeginUpdate()
        Predicados.Clear()
        Predicados.AddPredicate(predicate)
        EndUpdate()
    End Sub

    Public Function IsNullOrEmpty() As Boolean
        Return Predicados.IsNullOrEmpty
    End Function
#End Region

End Class

''' <summary>
''' Subclasses decide how expressions, ObjetoFiltrado and business items become predicates.
''' </summary>
Public MustInherit Class PredicateCollection
    Inherits ObservableCollection(Of PredicateBase)

    Public Event SolicitudActualizarEvent As EventHandler
    ''' <summary>
    ''' Copied onto every predicate added, so children report the multi-predicate as their parent
    ''' expression.
    ''' </summary>
    Public ReadOnly ParentExpression As SydadexExpression

    Protected MustOverride Function TryNewPredicateFrom(obj As Object) As PredicateBase

    Public Sub New(exp As SydadexExpression)
        ParentExpression = exp
    End Sub

    ''' <summary>
    ''' Add and Insert go through here. Subscribing before the base insert means the child is wired
    ''' when CollectionChanged fires.
    ''' </summary>
    Protected Overrides Sub InsertItem(i As Integer, p As PredicateBase)
        SuscribirseAEventosPredicado(p)
        MyBase.InsertItem(i, p)
    End Sub
    Public Sub AddPredicate(p As PredicateBase)
        Add(p)
    End Sub
    Public MustOverride Sub AddPredicate(objf As ObjetoFiltrado)
    Public MustOverride Sub AddPredicate(o As ICommonBusinessItem)

    ''' <summary>
    ''' Works on Items directly to raise one Replace notification instead of a remove plus an add.
    ''' The old predicate must be in the collection, since an index of -1 makes Insert throw.
    ''' </summary>
    Public Sub Replace(oldPredicate As PredicateBase, newPredicate As PredicateBase)
        Dim index = IndexOf(oldPredicate)
        Items.Insert(index, newPredicate)
        SuscribirseAEventosPredicado(newPredicate)
        Items.Remove(oldPredicate)
        OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Replace, New PredicateBase() {newPredicate}.ToList(), New PredicateBase() {oldPredicate}.ToList(), index))
    End Sub
    ''' <summary>
    ''' Inserting in reverse at one index keeps the given order. With old at 2 and new [a, b], b
    ''' goes to 2, then a goes to 2, giving a, b, and old (now at 4) is removed. A single Reset
    ''' replaces per-item notifications.
    ''' </summary>
    Public Sub ReplaceForRange(oldPredicate As PredicateBase, newPredicates As IEnumerable(Of PredicateBase))
        Dim index = IndexOf(oldPredicate)
        For Each p In newPredicates.Reverse
            Items.Insert(index, p)
            SuscribirseAEventosPredicado(p)
        Next

        Items.Remove(oldPredicate)
        OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Count)))
        OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub
    ''' <summary>
    ''' A multi-predicate result is flattened into its children. A single predicate goes through Add
    ''' and raises an Add notification. A Nothing result leaves the collection empty without any
    ''' notification.
    ''' </summary>
    Friend Sub ReplacePredicates(predicate As IExpression)
        Items.Clear()
        Dim pred = TryNewPredicateFrom(predicate)
        If TypeOf pred Is MultiPredicateBase Then
            AddRange(DirectCast(pred, MultiPredicateBase))
        ElseIf pred IsNot Nothing Then
            AddPredicate(pred)
        End If
    End Sub
    Public Sub ReplacePredicates(predicates As IEnumerable(Of PredicateBase))
        Items.Clear()
        AddRange(predicates)
    End Sub
    Public Sub AddRange(multipredicate As MultiPredicateBase)
        AddRange(multipredicate.Predicados)
    End Sub
    ''' <summary>
    ''' Items.Add bypasses InsertItem, so subscription is done here. One Count change and one Reset
    ''' are raised for the whole batch.
    ''' </summary>
    Public Sub AddRange(predicates As IEnumerable(Of PredicateBase))
        For Each p In predicates
            Items.Add(p)
            SuscribirseAEventosPredicado(p)
        Next
        OnPropertyChanged(New PropertyChangedEventArgs(NameOf(Count)))
        OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))

    End Sub
    Protected Overrides Sub RemoveItem(index As Integer)
        DescribirseAEventosPredicado(Me(index))
        MyBase.RemoveItem(index)
    End Sub

    ''' <summary>
    ''' Detaching from the previous owner first means a moved predicate forwards to only one
    ''' collection, and re-adding to the same collection does not hook the handler twice.
    ''' </summary>
    Private Sub SuscribirseAEventosPredicado(p As PredicateBase)
        p.Padre?.DescribirseAEventosPredicado(p)
        p.Padre = Me
        p.ParentExpression = ParentExpression
        AddHandler p.RequestUpdateEvent, AddressOf LanzarSolicitudActualizar
    End Sub
    ''' <summary>
    ''' ParentExpression is left as it was.
    ''' </summary>
    Private Sub DescribirseAEventosPredicado(p As PredicateBase)
        p.Padre = Nothing
        RemoveHandler p.RequestUpdateEvent, AddressOf LanzarSolicitudActualizar
    End Sub

    ''' <summary>
    ''' Matching is by equivalence of the RenreVo texts, not by reference. Returns the first match,
    ''' or Nothing.
    ''' </summary>
    Public Function FindEquivalentPredicate(p As PredicateBase) As PredicateBase
        Dim r = p.RenreVo()
        Return FirstOrDefault(Function(pred) pred.RenreVo.EsEquivalente(r))
    End Function

    ''' <summary>
    ''' Handles both this collection's CollectionChanged and each child's RequestUpdateEvent, so
    ''' both surface as SolicitudActualizarEvent.
    ''' </summary>
    Private Sub LanzarSolicitudActualizar(sender As Object, e As EventArgs) Handles MyBase.CollectionChanged
        RaiseEvent SolicitudActualizarEvent(sender, e)
    End Sub

End Class

<SerializationPriority(SerializationPriorities.SelectedRowPredicate)>
Public Class PredicateSelectedRow
    Inherits Predicate
    ''' <summary>
    ''' The text is parsed against the given catalog before Catalog is assigned.
    ''' </summary>
    Sub New(renreVo As String, cat As ICommonCatalog)
        MyBase.New(renreVo.ToExpression(cat))
        Catalog = cat
    End Sub
End Class
