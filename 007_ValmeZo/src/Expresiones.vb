' Holds the argument expressions of one predicate and reshapes them to fit the predicate's
' operator. Every add, remove, replace and clear passes through the overridden item hooks. These
' hooks wire change handlers, set each item's parent to the owning predicate, and keep
' _SelectAllExpresion pointing at a select-all item while one is present. Notifications are held
' back while _IsUpdating is set, and EndUpdate raises a single Reset. BeginUpdate throws when an
' update is already open, so callers must pair it with EndUpdate and must not nest it.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports Sydadex.Sql

Partial Public Class Expresiones
    Inherits ObservableCollection(Of SydadexExpression)

    ''' <summary>
    ''' Cached select-all item. It is cleared in PrepareToRemove and re-found by FindSelectAll when
    ''' that item leaves or changes value.
    ''' </summary>
    Private _SelectAllExpresion As SydadexExpression
    ''' <summary>
    ''' Owning predicate. Its Operator drives reshaping and insertion, and it becomes each item's
    ''' ParentExpression.
    ''' </summary>
    Private ReadOnly Predicate As Predicate
    Private _IsUpdating As Boolean

    Public ReadOnly Property ContainsSelectAll As Boolean
        Get
            Return _SelectAllExpresion IsNot Nothing
        End Get
    End Property

    Private Sub FindSelectAll()
        Me._SelectAllExpresion = Me.FirstOrDefault(Function(exp) exp.IsSelectAll)
    End Sub

    Public Sub New(p As Predicate)
        Me.Predicate = p
    End Sub

    ''' <summary>
    ''' SydadexExpression and PredicateBase instances are added as they are. Query objects are
    ''' wrapped. ICronoConsulta is converted through the last creator class registered for
    ''' Query. Predicate expressions become predicates. Constants, select-all and null store
    ''' their value, not the expression itself.
    ''' </summary>
    Public Sub AddNewExpression(obj As Object)
        If EsExpresionBellaLin(obj) Then
            MyBase.Add(CType(obj, SydadexExpression))
        ElseIf TypeOf obj Is Query Then
            MyBase.Add(New SydadexExpression(obj))
        ElseIf TypeOf obj Is ICronoConsulta Then
            Dim consulta As Object = Sydadex.Sql.ExtensionesDeType.TryCreateFrom(ExtensionesDeType.CreatorClasses(GetType(Query)).Last, obj)
            MyBase.Add(New SydadexExpression(consulta))
        ElseIf TypeOf obj Is Sql.IExpression Then
            Dim expresion = DirectCast(obj, Sql.IExpression)
            If expresion.IsPredicate Then
                MyBase.Add(DirectCast(ValmeZo.Predicate.CreatePredicate(expresion), SydadexExpression))
            ElseIf expresion.IsConstant OrElse expresion.IsSelectAll OrElse expresion.IsNull Then
                MyBase.Add(New SydadexExpression(expresion.GetExpressionValue))
            Else
                MyBase.Add(New SydadexExpression(CObj(expresion)))
            End If
        Else
            MyBase.Add(New SydadexExpression(obj))
        End If
    End Sub

    ''' <summary>
    ''' Replaces the contents in one batch and then adapts them to the operator. The call is
    ''' silently skipped while an update is open.
    ''' </summary>
    Public Sub AsignarExpresiones(valores As IEnumerable(Of Object))
        If Not _IsUpdating Then
            BeginUpdate()
            Me.Clear()
            For Each valor In valores
                AddNewExpression(valor)
            Next
            EndUpdate()
            AdaptarColeccionSegunOperador()
        End If
    End Sub

    Private Shared Function EsExpresionBellaLin(value As Object) As Boolean
        Return TypeOf value Is SydadexExpression OrElse TypeOf value Is PredicateBase
    End Function

    Public Function Valores() As IEnumerable(Of Object)
        Return Me.Select(Function(exp) exp.Value)
    End Function

    Public Function ContainsValue(obj As Object) As Object
        Return Valores.Contains(obj)
    End Function

    Private ReadOnly Property SingleExpressionIsQuery As Boolean
        Get
            Return Me.Count = 1 AndAlso Me.Single.ValueIsQuery
        End Get
    End Property

    Private ReadOnly Property SingleExpressionIsMultipredicate As Boolean
        Get
            Return Me.Count = 1 AndAlso TypeOf Me.Single Is MultiPredicate
        End Get
    End Property

    ''' <summary>Subquery operators (EsSubConsulta) keep a single query expression.</summary>
    Private ReadOnly Property PredicateOperatorIsQuery As Boolean
        Get
            Return Me.Predicate.Operator.EsSubConsulta
        End Get
    End Property

    Private ReadOnly Property PredicateOperatorIsThat As Boolean
        Get
            Return {Sydadex.Sql.OperatorType.AllThat, Sydadex.Sql.OperatorType.AnyThat}.Contains(Me.Predicate.Operator)
        End Get
    End Property

    ''' <summary>
    ''' Opens its own update, so calling it inside an open update throws; the final EndUpdate raises
    ''' a single Reset.
    ''' </summary>
    Friend Sub AdaptarColeccionSegunOperador()
        BeginUpdate()
        If PredicateOperatorIsQuery Then
            If Not SingleExpressionIsQuery Then
                SetQueryExpression()
            End If
        ElseIf PredicateOperatorIsThat Then
            If Not SingleExpressionIsMultipredicate Then
                SetMultiPredicateExpression()
            End If
        Else
            EliminarExpresionesEspeciales()
            ' Only operators that are neither list nor simple are padded with empty expressions up
            ' to their minimum count.
            If Not Me.Predicate.Operator.EsLista AndAlso Not Me.Predicate.Operator.EsSimple Then
                Do While Me.Count < Me.Predicate.Operator.MinimoSubInstrucciones
                    MyBase.Add(New SydadexExpression)
                Loop
            End If
            If Not Me.Predicate.Operator.EsLista And Not Me.Predicate.Operator.EsEspecial Then
                ' Between keeps only the lowest and highest items. For example, five values
                ' collapse to the first and last in sort order, and a single item is both ends and
                ' stays.
                If Me.Predicate.Operator = Sydadex.Sql.OperatorType.Between Then
                    Dim Ordenadas As IEnumerable(Of SydadexExpression)
                    If Me.Predicate.BusinessItem?.LovOrderBy IsNot Nothing Then
                        Dim ListaDeValores = Me.Predicate.BusinessItem.TryListOfValues
                        ' Sorts by position in the business item's list of values, with -1 as the
                        ' fallback, so absent values sort first.
                        Ordenadas = Me.OrderBy(Function(exp) Sydadex.Sql.CoreModule.Try(Function() ListaDeValores.IndexOf(exp.Value), -1)).ToList
                    Else
                        Ordenadas = Me.OrderBy(Function(exp) exp.RenreVo).ToList
                    End If
                    Dim Ultima = Ordenadas.LastOrDefault
                    Dim Primera = Ordenadas.FirstOrDefault
                    Dim Sobrantes = Me.Where(Function(exp) Not {Ultima, Primera}.Contains(exp)).ToList
                    For Each Sobrante In Sobrantes
                        MyBase.Remove(Sobrante)
                    Next
                Else
                    Dim Minimo = Me.Predicate.Operator.MinimoSubInstrucciones
                    If Me.Count > Minimo Then
                        ' With fewer than 1000 surplus items they are removed from the end one at
                        ' a time. Otherwise the first Minimo items are kept and re-added after one
                        ' Clear. Example: Minimo 2 and 5 items drops the last three.
                        If Me.Count - Minimo < 1000 Then
                            Do While Me.Count > Minimo
                                MyBase.Remove(Me.Last)
                            Loop
                        Else
                            Dim Conservadas = Me.Take(Minimo).ToList
                            Me.Clear()
                            Conservadas.ForEach(Sub(item) MyBase.Add(item))
                        End If
                    End If
                End If
            End If
        End If
        EndUpdate()
    End Sub

    Private Sub SetMultiPredicateExpression()
        Me.Clear()
        MyBase.Add(New MultiPredicate)
    End Sub

    ''' <summary>
    ''' Replaces everything with one new query. When the predicate has a left part, that part is
    ''' added as the query's column.
    ''' </summary>
    Private Sub SetQueryExpression()
        Me.Clear()
        Dim consulta As New Query
        MyBase.Add(New SydadexExpression(CObj(consulta)))
        Dim predicado As IQueryPredicate = Me.Predicate
        If predicado?.LeftPart IsNot Nothing Then
            consulta.Columns.AddColumna(predicado.LeftPart)
        End If
    End Sub

    ''' <summary>
    ''' Drops query-valued and multi-predicate items, which only the subquery and AllThat/AnyThat
    ''' operators use.
    ''' </summary>
    Private Sub EliminarExpresionesEspeciales()
        For Each exp In Me.Where(Function(e) e.ValueIsQuery Or TypeOf e Is MultiPredicate).ToList
            MyBase.Remove(exp)
        Next
    End Sub

    ''' <summary>
    ''' All additions, including MyBase.Add, land here, so wiring and select-all tracking happen for
    ''' every insert.
    ''' </summary>
    Protected Overrides Sub InsertItem(i As Integer, p As SydadexExpression)
        PrepareToInsert(p)
        ' Sliding window for bounded operators: once full at Minimo items, the oldest item is
        ' dropped and the new one appended. Example: Minimo 2, [a,b] plus c at index 2 gives
        ' [b,c].
        If Me.Predicate.Operator.TieneMaximoDeInstrucciones AndAlso Me.Count > 0 AndAlso Me.Count = Me.Predicate.Operator.MinimoSubInstrucciones Then
            ' Begins an update only if none is open, so a sliding insert ends it itself and a
            ' batch caller's update stays open.
            Dim IniciadaAqui = BeginUpdateIfNotAlready()
            Me.RemoveAt(0)
            MyBase.InsertItem(i - 1, p)
            If IniciadaAqui Then
                EndUpdate()
            End If
        Else
            ' A select-all item is removed before anything else is inserted, and the index shifts
            ' by one to account for it.
            If ContainsSelectAll Then
                MyBase.Remove(_SelectAllExpresion)
                i -= 1
            End If
            Sydadex.Sql.CoreModule.Try(Sub() MyBase.InsertItem(i, p))
        End If
        If p.IsSelectAll Then
            _SelectAllExpresion = p
        End If
    End Sub

    Protected Overrides Sub RemoveItem(index As Integer)
        Dim exp = Me(index)
        ' The reference is captured before PrepareToRemove clears the cache, so a rescan can still
        ' be triggered afterward.
        Dim EraSelectAll = exp Is _SelectAllExpresion
        PrepareToRemove(exp)
        MyBase.RemoveItem(index)
        If EraSelectAll Then
            FindSelectAll()
        End If
    End Sub

    Private Sub PrepareToInsert(exp As SydadexExpression)
        Dim actualizador = TryCast(exp, IActualizador)
        If actualizador IsNot Nothing Then
            AddHandler actualizador.RequestUpdateEvent, AddressOf ActualizarPredicado
        End If
        AddHandler exp.ExpressionChanged, AddressOf OnExpressionValueChanged
        exp.ParentExpression = Me.Predicate
    End Sub

    Private Sub PrepareToRemove(exp As SydadexExpression)
        If exp Is _SelectAllExpresion Then
            _SelectAllExpresion = Nothing
        End If
        RemoveHandler exp.ExpressionChanged, AddressOf OnExpressionValueChanged
        If TypeOf exp Is IActualizador Then
            RemoveHandler exp.Cast(Of IActualizador).RequestUpdateEvent, AddressOf ActualizarPredicado
        End If
    End Sub

    Protected Overrides Sub SetItem(index As Integer, item As SydadexExpression)
        ' Handlers are only unwired from an existing item; the new item is always wired.
        If index < Me.Count Then
            Dim anterior = Me(index)
            PrepareToRemove(anterior)
        End If
        PrepareToInsert(item)
        MyBase.SetItem(index, item)
        If item.IsSelectAll Then
            _SelectAllExpresion = item
        End If
    End Sub

    Protected Overrides Sub ClearItems()
        Me.ForEach(Sub(item) PrepareToRemove(item))
        MyBase.ClearItems()
    End Sub

    Private Sub OnExpressionValueChanged(sender As SydadexExpression)
        ' Rescans when an item takes the select-all value, or when the tracked select-all item
        ' changes to another value.
        If sender.Value Is Sydadex.Sql.SelectAll.Value OrElse sender Is _SelectAllExpresion AndAlso sender.Value IsNot Sydadex.Sql.SelectAll.Value Then
            FindSelectAll()
        End If
    End Sub

    Private Sub ActualizarPredicado(sender As Object, e As EventArgs)
        Me.Predicate.NotifySomePropertiesMightHaveChanges(sender, e)
    End Sub

    ''' <summary>
    ''' A second BeginUpdate without EndUpdate throws, which also guards
    ''' AdaptarColeccionSegunOperador against nesting.
    ''' </summary>
    Public Sub BeginUpdate()
        If _IsUpdating Then
            Throw New Exception(Language.Literals.CollectionAlreadyBeingUpdatedExceptionMessage)
        End If
        _IsUpdating = True
    End Sub

    Private Function BeginUpdateIfNotAlready() As Boolean
        If _IsUpdating Then
            Return False
        Else
            BeginUpdate()
            Return True
        End If
    End Function

    ''' <summary>
    ''' While updating, both the event and the predicate notification are suppressed.
    ''' </summary>
    Protected Overrides Sub OnCollectionChanged(e As NotifyCollectionChangedEventArgs)
        If Not _IsUpdating Then
            MyBase.OnCollectionChanged(e)
            ActualizarPredicado(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Clears the flag first so the Reset passes through OnCollectionChanged and reaches the
    ''' predicate.
    ''' </summary>
    Public Sub EndUpdate()
        _IsUpdating = False
        OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub

End Class
