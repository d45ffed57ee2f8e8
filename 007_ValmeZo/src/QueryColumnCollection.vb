' Holds the ordered columns of one Query as an observable list and keeps two cached sub-lists in
' collection order: dimensions (columns whose IsMeasure is False) and indicators (measures).
' Inserts and removes only take effect while AllowChanges is True, and moves are gated by the
' query's panel when there is one. Every inserted column gets this collection as parent, and its
' events are re-raised through the collection's own events. Each collection-change notification
' first rebuilds the dimension/indicator split and then raises RequestUpdateEvent. Batch
' operations (EnsureSameVisibleOrder, ReplaceColumns) suppress those notifications through
' IsCollectionBeingModified and raise a single Reset at the end.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports Sydadex.Sql

Public Class QueryColumnCollection
    Inherits ObservableCollection(Of QueryColumn)

#Region "Construcción"

    Private _Query As Query

    Public ReadOnly Property Query As Query
        Get
            Return _Query
        End Get
    End Property

    ''' <summary>
    ''' May be Nothing, so MoveItem checks it before reading AllowMoveColumns.
    ''' </summary>
    Private ReadOnly Property Panel As DataPanel
        Get
            Return Query.Panel
        End Get
    End Property


    ''' <summary>
    ''' True while ReplaceColumns is running even if the query forbids changes, so drill
    ''' replacements can get past the InsertItem and RemoveItem gates.
    ''' </summary>
    Public ReadOnly Property AllowChanges As Boolean
        Get
            Return Query.AllowChanges OrElse _IsApplyingDrillItems
        End Get
    End Property

    Private _IsInitialized As Boolean
    Private Property IsInitialized As Boolean
        Get
            Return _IsInitialized
        End Get
        Set(value As Boolean)
            _IsInitialized = value
        End Set
    End Property

    Public Sub New(ByVal c As Query)
        _Query = c
        IsInitialized = True
    End Sub

    ''' <summary>
    ''' Sets IsInitialized to False during the adds, so InsertItem assigns no default sort and
    ''' OnCollectionChanged neither rebuilds the split nor raises RequestUpdateEvent. The split is
    ''' rebuilt once at the end. The source is copied with ToList before any column is added.
    ''' </summary>
    Public Sub New(ByVal c As Query, ByVal cols As IEnumerable(Of IQueryColumn))
        MyClass.New(c)
        IsInitialized = False
        For Each col As IQueryColumn In cols.ToList
            Me.Add(col)
        Next
        IsInitialized = True
        Me.RefreshColumnsTypes()
    End Sub


#End Region

#Region "Alta de columnas"

    ''' <summary>
    ''' Overridable factory used by every NewColumn-based insert and replace path, so subclasses can
    ''' supply their own column type.
    ''' </summary>
    Public Overridable Function NewColumn(ByVal o As ICommonBusinessItem) As QueryColumn
        Return New QueryColumn(Me.Query, o)
    End Function

    Public Overridable Function NewColumn(ByVal col As Sydadex.Sql.ISydadexColumn) As QueryColumn
        Return New QueryColumn(Me.Query, col)
    End Function

    Public Sub AddColumna(ByVal o As ICommonBusinessItem)
        AddColumna(NewColumn(o))
    End Sub
    ''' <summary>
    ''' Builds expression text from the pattern attribute of the chosen function. For countdistinct,
    ''' the second pattern argument is the RenreVo of the first usable indicator, run through
    ''' IfIsNull with the item's NameWithGuid; Nothing reaches IfIsNull when there is no usable
    ''' indicator. The text is turned into an expression against the item's catalog.
    ''' </summary>
    Public Sub AddColumna(ByVal o As ICommonBusinessItem, ByVal op As CustomSqlFunctions)
        Dim s As String = Nothing
        If op = CustomSqlFunctions.countdistinct Then
            s = String.Format(op.GetEnumAttribute(Of PatternAttribute).Pattern, o.NameWithGuid, Me.IndicadoresUtiles.FirstOrDefault?.RenreVo.IfIsNull(o.NameWithGuid))
        Else
            s = String.Format(op.GetEnumAttribute(Of PatternAttribute).Pattern, o.NameWithGuid)
        End If
        AddColumna(s.ToExpression(o.Catalog))
    End Sub

    Public Sub AddColumna(ByVal col As Sydadex.Sql.ISydadexColumn)
        AddColumna(NewColumn(col))
    End Sub
    ''' <summary>
    ''' An expression with no catalog is flagged as calculated. The alias is left to be generated
    ''' automatically.
    ''' </summary>
    Public Sub AddColumna(ByVal exp As Sydadex.Sql.IExpression)
        Dim c = Me.Query.NewColumn
        c.IsAutomaticAlias = True
        c.IsCalculated = exp.Catalog Is Nothing
        c.SydadexExpression.Value = exp
        AddColumna(c)
    End Sub

    ''' <summary>
    ''' When every dimension currently precedes every measure, a new dimension goes just before the
    ''' first cached indicator, so dimensions stay first. Measures, and dimensions added when the
    ''' order is already mixed, are appended. This relies on the cached indicator list being
    ''' current.
    ''' </summary>
    Public Sub AddColumna(ByVal c As QueryColumn)
        If Not c.IsMeasure AndAlso EstanLasDimensionesAlFinal() Then
            Dim indics = Me.Indicadores
            If indics.Count = 0 Then
                Me.Add(c)
            Else
                InsertColumna(indics.First, c)
            End If
        Else
            Me.Add(c)
        End If
    End Sub

    Private Sub AsignarmeComoPadreDe(ByVal item As QueryColumn)
        item.SetParent(Me)
        SuscribirseAEventosColumna(item)
    End Sub

#End Region

#Region "Manipulación de Columnas"

    ''' <summary>
    ''' Silently drops the insert when changes are not allowed. After initialization, the first
    ''' dimension added to a collection with no cached dimensions becomes the ascending primary sort
    ''' column (Orden 0).
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As QueryColumn)
        If Me.AllowChanges Then
            If Me.IsInitialized AndAlso Me.Dimensiones.Count = 0 AndAlso Not item.IsMeasure Then
                item.Orden = 0
                item.ModoOrden = OrderMode.Asc
            End If
            AsignarmeComoPadreDe(item)
            MyBase.InsertItem(index, item)
        End If
    End Sub


    Public Sub InsertColumna(ByVal referencedColumn As QueryColumn, ByVal o As ICommonBusinessItem)
        InsertColumna(referencedColumn, NewColumn(o))
    End Sub
    ''' <summary>
    ''' The new column takes the position of referencedColumn, pushing it one place to the right.
    ''' </summary>
    Public Sub InsertColumna(ByVal referencedColumn As QueryColumn, ByVal newColumn As QueryColumn)
        Me.Insert(Me.IndexOf(referencedColumn), newColumn)
    End Sub

    Public Sub InsertColumnaAfter(ByVal referencedColumn As QueryColumn, ByVal o As ICommonBusinessItem)
        Me.Insert(Me.IndexOf(referencedColumn) + 1, NewColumn(o))
    End Sub


    ''' <summary>
    ''' With no panel, AllowChanges decides. With a panel, only the panel's AllowMoveColumns
    ''' decides, whatever AllowChanges says.
    ''' </summary>
    Protected Overrides Sub MoveItem(ByVal oldIndex As Integer, ByVal newIndex As Integer)
        If (Me.AllowChanges AndAlso (Me.Panel Is Nothing)) OrElse (Me.Panel IsNot Nothing AndAlso Me.Panel.AllowMoveColumns) Then
            MyBase.MoveItem(oldIndex, newIndex)
        End If
    End Sub

    Public Sub Replace(ByVal referencedColumn As QueryColumn, ByVal o As ICommonBusinessItem)
        Replace(referencedColumn, Me.NewColumn(o))
    End Sub
    ''' <summary>
    ''' The replacement inherits the old column's sort position and direction. Event wiring is
    ''' swapped before the indexer assignment, which goes through SetItem rather than the
    ''' AllowChanges gate. A referencedColumn not in the list gives IndexOf -1 and the indexer
    ''' throws.
    ''' </summary>
    Public Sub Replace(ByVal referencedColumn As QueryColumn, ByVal newColumn As QueryColumn)
        newColumn.Orden = referencedColumn.Orden
        newColumn.ModoOrden = referencedColumn.ModoOrden
        AsignarmeComoPadreDe(newColumn)
        DescribirseAEventosColumna(referencedColumn)
        Me(Me.IndexOf(referencedColumn)) = newColumn
    End Sub

    ''' <summary>
    ''' Unsubscribes before removal because Me(index) no longer refers to this column afterwards.
    ''' After removing, asks the query to disable columns with errors.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        If Me.AllowChanges Then
            DescribirseAEventosColumna(Me(index))
            MyBase.RemoveItem(index)
            Me.Query.DisableColumnsWithErrors()
        End If
    End Sub

    Protected Overridable Sub SuscribirseAEventosColumna(ByVal c As QueryColumn)
        AddHandler c.RequestUpdateEvent, AddressOf RaiseRequestUpdate
        AddHandler c.ColumnaOrdenada, AddressOf LanzarColumnaOrdenada
        AddHandler c.VisibilityChanged, AddressOf RaiseColumnVisibilityChanged
        AddHandler c.CalculatedColumnIsMeasureChanged, AddressOf OnCalculatedColumnIsMeasureChanged
        AddHandler c.ChartSerieTypeChanged, AddressOf RaiseChartSerieTypeChanged
        AddHandler c.BundleChangedEvent, AddressOf RaiseBundleChanged
    End Sub

    Protected Overridable Sub DescribirseAEventosColumna(ByVal c As QueryColumn)
        RemoveHandler c.RequestUpdateEvent, AddressOf RaiseRequestUpdate
        RemoveHandler c.ColumnaOrdenada, AddressOf LanzarColumnaOrdenada
        RemoveHandler c.VisibilityChanged, AddressOf RaiseColumnVisibilityChanged
        RemoveHandler c.CalculatedColumnIsMeasureChanged, AddressOf OnCalculatedColumnIsMeasureChanged
        RemoveHandler c.ChartSerieTypeChanged, AddressOf RaiseChartSerieTypeChanged
        RemoveHandler c.BundleChangedEvent, AddressOf RaiseBundleChanged
    End Sub


#End Region

#Region "Obtención de columnas"

    Public Function ColumnasVisibles() As IEnumerable(Of QueryColumn)
        Return Me.Where(Function(c) c.Visible)
    End Function

    ''' <summary>
    ''' Cached lists, replaced wholesale by RefreshColumnsTypes and patched in place by
    ''' CheckColumnType. They are exposed without copying, so a reference obtained before a rebuild
    ''' keeps the old list.
    ''' </summary>
    Private _Dimensiones As New List(Of QueryColumn)
    Private _Indicadores As New List(Of QueryColumn)

    Public ReadOnly Property Dimensiones() As IEnumerable(Of QueryColumn)
        Get
            Return _Dimensiones
        End Get
    End Property

    Public ReadOnly Property Indicadores() As IEnumerable(Of QueryColumn)
        Get
            Return _Indicadores
        End Get
    End Property

    Public Sub RefreshColumnsTypes()
        Dim dimensiones As New List(Of QueryColumn)
        Dim indicadores As New List(Of QueryColumn)
        For Each c In Me
            If c.IsMeasure Then
                indicadores.Add(c)
            Else
                dimensiones.Add(c)
            End If
        Next
        _Dimensiones = dimensiones
        _Indicadores = indicadores
    End Sub

    ''' <summary>
    ''' Moves a column whose IsMeasure flipped into the other cached list without a full rebuild.
    ''' Its index there is the number of that list's members that precede it in the collection.
    ''' Example: collection [A dim, B measure, C, D measure] with indicators [B, D]; C becoming a
    ''' measure scans A (not counted), then B (i=1), then C, so indicators become [B, C, D].
    ''' </summary>
    Friend Sub CheckColumnType(ByVal col As QueryColumn)
        If Me.IsInitialized AndAlso Me.Contains(col) Then
            Dim isMeasure = col.IsMeasure
            Dim oposite As List(Of QueryColumn) = Nothing
            If Me.Dimensiones.Contains(col) AndAlso isMeasure Then
                _Dimensiones.Remove(col)
                oposite = _Indicadores
            ElseIf Me.Indicadores.Contains(col) AndAlso Not isMeasure Then
                _Indicadores.Remove(col)
                oposite = _Dimensiones
            End If
            If oposite IsNot Nothing Then
                Dim i As Integer = 0
                For Each c In Me
                    If c Is col Then
                        oposite.Insert(i, col)
                        Exit For
                    Else
                        If oposite.Contains(c) Then
                            i += 1
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a snapshot list, so later collection changes do not alter it.
    ''' </summary>
    Public Function DimensionesUtiles() As IEnumerable(Of QueryColumn)
        Return Me.Dimensiones.Where(Function(c) c.IsUsable).ToList
    End Function
    Public Function IndicadoresUtiles() As IEnumerable(Of QueryColumn)
        Return Me.Indicadores.Where(Function(c) c.IsUsable).ToList
    End Function

    Public Function DimensionsOfType(Of Ttype)() As IEnumerable(Of QueryColumn)
        Return Me.Dimensiones.Where(Function(col) col.DataType Is GetType(Ttype) AndAlso col.IsUsable)
    End Function
    Public Function DimensionsOfDistinctType(Of Ttype)() As IEnumerable(Of QueryColumn)
        Return Me.Dimensiones.Where(Function(col) col.DataType IsNot GetType(Ttype) AndAlso col.IsUsable)
    End Function

    Public Function DimensionesGeograficas() As IEnumerable(Of QueryColumn)
        Return Me.Dimensiones.Where(Function(col) Not col.IsMeasure AndAlso col.EsDimensionGeografica AndAlso col.IsUsable).ToList
    End Function

    ''' <summary>
    ''' Indicators whose FieldName is absent from the table are excluded, not reported as
    ''' non-numeric.
    ''' </summary>
    Public Function IndicadoresNoNumericos(ByVal dt As DataTable) As IEnumerable(Of QueryColumn)
        Return Me.Indicadores.Where(Function(c) dt.Columns.Contains(c.FieldName)).Select(Function(col) New With {col, .dataColumn = dt.Columns(col.FieldName)}).Where(Function(a) Not a.dataColumn.DataType.IsNumericType).Select(Function(a) a.col).ToList
    End Function


    ''' <summary>
    ''' Returns False as soon as a non-measure column follows a measure, so True means all
    ''' dimensions come before all measures, or there are no measures.
    ''' </summary>
    Private Function EstanLasDimensionesAlFinal() As Boolean
        Dim lastDim As QueryColumn = Nothing
        For Each col In Me
            If col.IsMeasure Then
                lastDim = col
            Else
                If lastDim IsNot Nothing Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' With usable dimensions [X, Y, Z], swapped arguments return Y and unswapped return X. With a
    ''' single usable dimension, swapping has no effect. With none, the result is Nothing.
    ''' </summary>
    Public Function ColumnaPrimeraDimensionEfectiva(ByVal argumentosIntercambiados As Boolean) As QueryColumn
        Dim dimensiones = DimensionesUtiles()
        If argumentosIntercambiados And dimensiones.Count > 1 Then
            Return dimensiones.ElementAt(1)
        Else
            Return dimensiones.FirstOrDefault
        End If
    End Function
    ''' <summary>
    ''' Mirror of the first-dimension choice: with [X, Y, Z], unswapped returns Y and swapped
    ''' returns X. Fewer than two usable dimensions gives Nothing.
    ''' </summary>
    Public Function ColumnaSegundaDimensionEfectiva(ByVal argumentosIntercambiados As Boolean) As QueryColumn
        Dim dimensiones = DimensionesUtiles()
        If dimensiones.Count < 2 Then
            Return Nothing
        ElseIf Not argumentosIntercambiados Then
            Return dimensiones.ElementAt(1)
        Else
            Return dimensiones.First
        End If
    End Function

    ''' <summary>
    ''' Matches calculated columns whose RenreVo contains the name anywhere as a substring.
    ''' </summary>
    Friend Function ColumnsWithReferenceTo(ByVal columnName As String) As IEnumerable(Of QueryColumn)
        Return Me.Where(Function(col) col.IsCalculated AndAlso col.RenreVo.Contains(columnName)).ToList
    End Function

#End Region

#Region "Ordenaciones"

    Public Function ColumnasOrden() As IEnumerable(Of QueryColumn)
        Return Me.SortingColumns.Cast(Of QueryColumn)()
    End Function

    ''' <summary>
    ''' Swapped arguments are only accepted with exactly two cached dimensions, counting unusable
    ''' ones. The result is the first column in collection order with Orden 0, skipping the
    ''' effective second dimension.
    ''' </summary>
    Public Function ColumnaOrden(ByVal argumentosIntercambiados As Boolean) As QueryColumn
        If argumentosIntercambiados AndAlso Me.Dimensiones.Count <> 2 Then Return Nothing
        Dim secondDim = ColumnaSegundaDimensionEfectiva(argumentosIntercambiados)
        Return Me.Where(Function(c) c.Orden = 0 AndAlso c IsNot secondDim).FirstOrDefault
    End Function

    ''' <summary>
    ''' Converts a position among visible columns into a collection index by adding one for each
    ''' hidden column at indices 0 through posicionDeseada. Example: [A visible, B hidden, C
    ''' visible] with position 1 counts B and returns 2, the index of C. The position must be below
    ''' Count, or the indexer throws.
    ''' </summary>
    Public Function NuevoIndexVisible(ByVal posicionDeseada As Integer) As Integer
        Dim newIndex As Integer = posicionDeseada
        For i = 0 To posicionDeseada
            If Not Me(i).Visible Then newIndex += 1
        Next
        Return newIndex
    End Function

#End Region

#Region "Eventos"

    Private _IsCollectionBeingModified As Boolean
    Public ReadOnly Property IsCollectionBeingModified As Boolean
        Get
            Return _IsCollectionBeingModified
        End Get
    End Property

    ''' <summary>
    ''' While the flag is set, an initialized collection drops the notification entirely, including
    ''' the base event. The flag is also held during the base call, so changes that listeners make
    ''' inside their handlers raise nothing. Before initialization, the base event is raised with no
    ''' rebuild and no RequestUpdateEvent.
    ''' </summary>
    Protected Overrides Sub OnCollectionChanged(e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If IsInitialized Then
            If Not _IsCollectionBeingModified Then
                Me.RefreshColumnsTypes()
                _IsCollectionBeingModified = True
                MyBase.OnCollectionChanged(e)
                _IsCollectionBeingModified = False
                RaiseRequestUpdate(Me, e)
            End If
        Else
            MyBase.OnCollectionChanged(e)
        End If
    End Sub

    Private Sub OnCalculatedColumnIsMeasureChanged(ByVal sender As Object, ByVal e As EventArgs)
        CheckColumnType(sender)
    End Sub

    ''' <summary>
    ''' Requires exactly the current visible columns, in any order, and throws otherwise. Each
    ''' column whose visible index differs from its target slot is moved with notifications
    ''' suppressed. A single Reset is raised only if at least one move happened. Moves go through
    ''' MoveItem, so a panel that forbids moving leaves the order unchanged.
    ''' </summary>
    Public Sub EnsureSameVisibleOrder(ByVal cols As IEnumerable(Of QueryColumn))
        If cols.Count <> ColumnasVisibles.Count OrElse cols.Any(Function(col) Not Me.Contains(col)) Then
            Throw New NotExpectedException
        End If
        _IsCollectionBeingModified = True
        Dim ordenAlterado As Boolean = False
        Dim prevIndex As Integer = 0
        For Each col In cols
            Dim currentIndex = ColumnasVisibles.IndexOf(col)
            If currentIndex <> prevIndex Then
                Me.Move(currentIndex, Me.NuevoIndexVisible(prevIndex))
                ordenAlterado = True
            End If
            prevIndex += 1
        Next
        _IsCollectionBeingModified = False
        If ordenAlterado Then Me.OnCollectionChanged(New System.Collections.Specialized.NotifyCollectionChangedEventArgs(System.Collections.Specialized.NotifyCollectionChangedAction.Reset))
    End Sub


    ''' <summary>
    ''' The drill item's Data must be a Query. Only its dimensions or only its indicators, depending
    ''' on Type, replace the matching group here, added as clones. Both flags are cleared before the
    ''' final Reset, which rebuilds the cached lists.
    ''' </summary>
    Public Sub ReplaceColumns(ByVal drillItem As DrillItem)
        _IsCollectionBeingModified = True
        _IsApplyingDrillItems = True
        Dim q = DirectCast(drillItem.Data, Query)
        If drillItem.Type = DrillItemTypes.Dimensions Then
            Dimensiones.ForEach(Sub(col) col.Eliminar)
            q.Columns.Dimensiones.ForEach(Sub(col) AddColumna(col.SydadexClone))
        Else
            Indicadores.ForEach(Sub(col) col.Eliminar)
            q.Columns.Indicadores.ForEach(Sub(col) AddColumna(col.SydadexClone))
        End If
        _IsApplyingDrillItems = False
        _IsCollectionBeingModified = False
        OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub

    Public Event RequestUpdateEvent As EventHandler

    ''' <summary>
    ''' Column senders first get their dimension/indicator membership rechecked, so listeners see
    ''' current lists.
    ''' </summary>
    Private Sub RaiseRequestUpdate(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is QueryColumn Then
            CheckColumnType(sender)
        End If
        RaiseEvent RequestUpdateEvent(sender, e)
    End Sub

    Public Event ColumnaOrdenada As EventHandler

    Private Sub LanzarColumnaOrdenada(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ColumnaOrdenada(sender, e)
    End Sub

    Public Event ColumnVisibilityChanged As EventHandler

    Private Sub RaiseColumnVisibilityChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ColumnVisibilityChanged(sender, e)
    End Sub

    Public Event ChartSerieTypeChanged As EventHandler
    Private Sub RaiseChartSerieTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent ChartSerieTypeChanged(sender, e)
    End Sub

    Public Event BundleChangedEvent As EventHandler

    Private Sub RaiseBundleChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent BundleChangedEvent(sender, e)
    End Sub


    Private _IsApplyingDrillItems As Boolean


#End Region

    'Llamado al importar query cuando está muy desactualizado para adecentar los campos
    Public Sub UpdateCatalog()
        ' Rebuilds the dimension/indicator split once every column has updated its catalog data.
        Me.ForEach(Sub(col) col.UpdateCatalog())
        RefreshColumnsTypes()
    End Sub

End Class
