' Models one column of a query: its expression, alias, filters, display settings, sort order,
' aggregation and grouping (bundle) behaviour. The expression is held in a SydadexExpression,
' which can be assigned only once; later changes come from catalog switches, object substitution
' or queued reference renames applied when it is read. Many settings fall back to the linked
' business item when no explicit value is set, and derived values (automatic names, measure flag,
' compatibility results) are cached until ForgetExpressionInformation clears them. Changes reach
' the owning query through RequestUpdateEvent and the visibility, bundle, chart and measure
' events. The column becomes part of a query through the constructors or SetParent, which gives it
' the query, the sibling collection and the filters' parent expression.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports Sydadex.Sql.UnFormatPatterns

Public Class QueryColumn
    Implements IActualizador
    Implements IQueryColumn
    Implements IDisplayColumn

    ''' <summary>
    ''' Default means no explicit choice; ActualAggregationFunction then derives the function from
    ''' the business item or the measure flag.
    ''' </summary>
    Property AggregationFunction As AggregationTypes = AggregationTypes.Default Implements IColumnBase.AggregationFunction

    Public Property DataInputValuesSql As ISydadexConsulta Implements IQueryColumn.DataInputValuesSql
    Public Property DataInputType As ColumnDataInputType Implements IQueryColumn.DataInputType
    Public Property IsKey As Boolean Implements IQueryColumn.IsKey
    Public Property IsAutomaticAlias As Boolean Implements IQueryColumn.IsAutomaticAlias
    Public Property Format As IFormat Implements IColumnBase.Format
    ''' <summary>
    ''' Número de orden con el que se establece el orden con el que aplicar uno o varios criterios de ordenación sobre la consulta.
    ''' </summary>
    '''<remarks>
    ''' No confundir con la ordenación de las columnas en la tabla, que nos definiría el orden de mostrado.
    ''' Un OrderByPosition distinto de ordenaciones distintas de las columnas implica la columna se calcula para su ordenación y que no se muestra en la tabla (al no ser una columna propia de la tabla).
    ''' </remarks>
    Public Property OrderByPosition As Integer Implements IQueryColumn.OrderByPosition
    Public Property IsDescending As Boolean Implements IQueryColumn.IsDescending
    ''' <summary>
    ''' Starts at -1 until a display sort index is assigned.
    ''' </summary>
    Public Property Orden As Integer = -1 Implements IDisplayColumn.SortIndex
    Public Property ModoOrden As OrderMode = OrderMode.None Implements IDisplayColumn.SortMode
    ''' <summary>
    ''' Establece manualmente la alineación a aplicar
    ''' </summary>
    ''' <remarks>El valor predeterminado será <see cref="ValmeZo.Alignment.Auto"/></remarks>
    Public Property Alignment As Alignment = Alignment.Auto Implements IDisplayColumn.Alignment
    Public Property ChartStack As String Implements IDisplayColumn.ChartStack

    Public Property AllowHeaderFiltering As Boolean = True Implements IDisplayColumn.AllowHeaderFiltering
    Public Property WrapText As Boolean Implements IQueryColumn.WrapText

    Private _Alias As String
    Public Property [Alias] As String Implements IColumnBase.Alias
        Get
            ' While the alias is automatic, the localized generated name is returned and _Alias is
            ' ignored.
            If IsAutomaticAlias Then Return AutomaticColumnName()
            Return _Alias
        End Get
        Set(ByVal value As String)
            ' Any explicit assignment turns the automatic alias off, so callers wanting an
            ' automatic alias must set IsAutomaticAlias to True after assigning Alias, as the
            ' business-item constructor does.
            _Alias = value
            IsAutomaticAlias = False
        End Set
    End Property
    ''' <summary>
    ''' Almacena el nombre de campo para el que ya se ha realizado la comprobacion de cambios de campo
    ''' </summary>
    Private _LastAliasInterno As String
    ''' <summary>
    ''' Devuelve el nombre interno de la columna
    ''' </summary>
    ''' <remarks>Si el nombre de la columna (interna) es modificado, el motor de consultas actualiza automáticamente todas las referencias a dicha columna en las expresiones.</remarks>
    Public ReadOnly Property FieldName As String Implements IDisplayColumn.FieldName
        Get
            ' Siblings are matched on the language-independent alias, so localized names cannot
            ' make two columns look distinct when they are not.
            Dim matchColumns = Columns.EmptyIfNull.Where(Function(c) c.ImmutableAlias.Equals(ImmutableAlias)).ToList()

            ' With duplicates, the suffix is the 1-based position among matching columns: if the
            ' second and fifth columns both resolve to "Sales", they become "Sales_1" and
            ' "Sales_2"; a lone column stays "Sales".
            Dim result = If(matchColumns.Count > 1, $"{ImmutableAlias}_{matchColumns.IndexOf(Me) + 1}", ImmutableAlias)

            ' Reading this property has a side effect: when the name differs from the one last
            ' returned (for example a duplicate was added, turning "Sales" into "Sales_1"),
            ' references to the old name in the query and sibling columns are renamed. Nothing is
            ' renamed on the first read.
            If _LastAliasInterno IsNot Nothing AndAlso result <> _LastAliasInterno Then ReplaceOldReferencesToMeWhenNeeded(_LastAliasInterno, result)

            _LastAliasInterno = result

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Language-independent name used to build FieldName, so the internal column name does not
    ''' change with the current language.
    ''' </summary>
    Private ReadOnly Property ImmutableAlias As String
        Get
            If IsAutomaticAlias Then Return AutomaticImmutableColumnName()
            Return [Alias]
        End Get
    End Property

    Public ReadOnly Property HyperlinkColumnAlias As String
        Get
            ' Name of the companion hyperlink column, for example "Sales_1_Hyperlink"; it follows
            ' FieldName, including any duplicate suffix.
            Return String.Format("{0}_Hyperlink", FieldName)
        End Get
    End Property
    Public ReadOnly Property AliasForFilter As String
        Get
            ' A business item with an Id column is filtered through that Id column's alias instead
            ' of through this column's own name.
            If HasIdDefined() Then Return BusinessItem.IdColumnAlias
            Return FieldName
        End Get
    End Property

    ''' <summary>
    ''' Filtrado a aplicar sobre los valores de esta columna
    ''' </summary>
    Private WithEvents __Filters As New MultiPredicate()

    Public ReadOnly Property Filters As MultiPredicate
        Get
            Return __Filters
        End Get
    End Property

    ''' <summary>
    ''' Exposes the filter predicates through the interface; in the setter an empty filter set is
    ''' replaced wholesale, while a non-empty one only gains the values that are PredicateBase
    ''' instances, and the rest are dropped.
    ''' </summary>
    Private Property IQueryColumn_Filters As IEnumerable(Of IQueryPredicateBase) Implements IQueryColumn.Filters
        Get
            Return Filters?.SubPredicates
        End Get
        Set(ByVal value As IEnumerable(Of IQueryPredicateBase))
            If Filters IsNot Nothing AndAlso value IsNot Nothing Then
                If Filters.IsNullOrEmpty() Then
                    Filters.SubPredicates = value
                    Return
                End If
                Filters.Predicados.AddRange(value.OfType(Of PredicateBase)())
            End If
        End Set
    End Property

    ''' <summary>
    ''' A filter change is handled as an expression change, because cached data such as the
    ''' automatic name includes the filter text.
    ''' </summary>
    Private Sub OnFiltersRequestUpdate(sender As Object, e As EventArgs) Handles __Filters.RequestUpdateEvent
        OnExpressionChanged()
    End Sub

    Private _SydadexExpression As SydadexExpression
    ''' <summary>
    ''' The setter splits an incoming filtered expression into its base expression and its filter:
    ''' the filter goes into Filters and FilterType, and only the base is stored. Because the
    ''' underlying SydadexExpression can be set only once, this setter works once per instance.
    ''' </summary>
    Private Property Expression As IExpression Implements IQueryColumn.Expression
        Get
            Return SydadexExpression
        End Get
        Set(ByVal value As Sql.IExpression)
            ' Nothing and values that are already SydadexExpression are stored as they are,
            ' without splitting out a filter.
            If value Is Nothing Or TypeOf value Is SydadexExpression Then
                SydadexExpression = CType(value, SydadexExpression)
                Return
            End If

            If value?.ExpressionFilter() IsNot Nothing Then
                Dim expr = value
                Dim droppedFilter = expr.ExpressionFilter
                ' Renders the current filters as an expression against the incoming catalog, so
                ' they can be compared with the filter carried by the new value.
                Dim filter = If(Filters.IsNullOrEmpty(), Nothing, Filters.RenreVo.TryToExpression(expr.Catalog)?.RenreVo)

                FilterType = expr.ExpressionFilterType
                ' The filter set is rebuilt only when it is empty or not equivalent to the
                ' incoming one, so an equivalent filter keeps its current predicates.
                If filter Is Nothing OrElse Not filter.EsEquivalente(droppedFilter.RenreVo().ToExpression(expr.Catalog).RenreVo()) Then
                    Filters.UpdateMultiPredicate(droppedFilter)
                End If
            Else
                ' An incoming expression without a filter removes any existing predicates.
                Filters.Predicados.Clear()
            End If

            ' Keeps only the unfiltered part of the expression, since the filter now lives in
            ' Filters.
            If value?.ExpressionFiltered() IsNot Nothing Then value = value.ExpressionFiltered()

            SydadexExpression = New SydadexExpression(value)
        End Set
    End Property

    ''' <summary>
    ''' Referencias al Catalogo de elementos
    ''' </summary>
    Public Property SydadexExpression As SydadexExpression
        Get
            ' The flag makes LanzarSolicitudActualizar swallow update requests while queued
            ' renames are written back, so a read cannot trigger a query refresh.
            _UpdatingExpression = True
            If _ReferencesToReplace.Count > 0 Then
                ' Applies, in one pass, every rename queued by sibling columns whose FieldName
                ' changed, and then empties the queue so it is applied once.
                Dim newExpresion = _SydadexExpression.Rename(_ReferencesToReplace)
                _SydadexExpression.Value = newExpresion
                _ReferencesToReplace.Clear()
            End If
            _UpdatingExpression = False
            Return _SydadexExpression
        End Get
        Private Set(ByVal value As SydadexExpression)
            ' The expression instance can be assigned only once per column; later changes go
            ' through its Value or Rename instead.
            If _SydadexExpression IsNot Nothing Then Throw New Exception(Literals.ExpressionAlreadyBeenSetted)

            _SydadexExpression = value
            ' Calculated columns do not resolve names against the catalog. IsCalculated must
            ' therefore be set before this assignment for the flag to be right, as the
            ' constructor taking ISydadexColumn does.
            _SydadexExpression.UsesCatalog = Not IsCalculated
            ' Links the expression to the owning query; SetParent repeats this when the column
            ' moves to a collection.
            _SydadexExpression.ParentExpression = Query
            ' Every change of the expression, including those made directly through its Value,
            ' clears this column's cached information and asks for an update.
            AddHandler _SydadexExpression.ExpressionChanged, AddressOf OnExpressionChanged
        End Set
    End Property

    Private Sub OnExpressionChanged(sender As SydadexExpression)
        OnExpressionChanged()
    End Sub

    Private Sub OnExpressionChanged()
        ' Caches are cleared before notifying, so listeners that read back the column see fresh
        ' values.
        ForgetExpressionInformation()
        NotifySomePropertiesMightHaveChanges()
    End Sub

    ''' <summary>
    ''' Pending renames, old name to new name, queued by sibling columns through
    ''' ReplaceOldReferencesToMeWhenNeeded and applied on the next read of SydadexExpression.
    ''' </summary>
    Friend _ReferencesToReplace As StringDictionary(Of String) = New StringDictionary(Of String)
    Private _UpdatingExpression As Boolean

    ''' <summary>
    ''' Caches the catalog-based measure check; cleared by ForgetExpressionInformation.
    ''' </summary>
    Private ReadOnly MemIsMeasure As New Memorizer(Of Boolean)

    ''' <summary>
    ''' Indicador interno de si es o no medida
    ''' </summary>
    ''' <remarks>No se utilizará directamente la propiedad, sino mediante <see cref="IsMeasure"/></remarks>
    Private _IsMeasure As Boolean = True

    ''' <summary>
    ''' Obtiene o establece si la columna debe ser considerada como "medida"
    ''' </summary>
    ''' <remarks>En las columnas calculadas se utilizará el indicador establecido manualmente en la columna, mientras que en el resto se calculará. Tanto con <see cref="Sydadex.Sql.ExtensionesDeExpression.IsMeasure(Sydadex.Sql.IExpression, Sql.EngineContext)">el metodo de extensión</see> como en <see cref="ReferencesOnlyMeasureColumns"> este</see> </remarks>
    Property IsMeasure As Boolean Implements IColumnBase.IsMeasure
        Get
            ' Calculated columns, and columns whose expression has no catalog, use only the stored
            ' flag, which defaults to True.
            If IsCalculated Then Return _IsMeasure
            If Expression?.Catalog Is Nothing Then Return _IsMeasure
            ' Only the catalog check is cached; ReferencesOnlyMeasureColumns is re-evaluated on
            ' every read, so a plain expression over measure columns reports True even when the
            ' catalog check says no.
            Return MemIsMeasure.GetOrAdd(Function()
                                             Dim context = CreateEngineContext()
                                             Return Expression.IsMeasure(context)
                                         End Function) OrElse ReferencesOnlyMeasureColumns
        End Get
        Set(value As Boolean)
            _IsMeasure = value
            ' Only calculated columns already in a collection raise the change event, because the
            ' value set matters for reads only in that case.
            If IsCalculated AndAlso Columns IsNot Nothing Then RaiseCalculatedColumnIsMeasureChanged()
        End Set
    End Property

    Dim _IsCalculated As Boolean
    Public Property IsCalculated As Boolean Implements IQueryColumn.IsCalculated
        Get
            Return _IsCalculated
        End Get
        Set(value As Boolean)
            _IsCalculated = value
            ' Keeps the expression's catalog usage in step: calculated columns do not resolve
            ' names against the catalog.
            If SydadexExpression IsNot Nothing Then SydadexExpression.UsesCatalog = Not value
        End Set
    End Property

    Dim _IsEnabled As Boolean = True
    Public Property IsEnabled As Boolean Implements IQueryColumn.IsEnabled
        Get
            Return _IsEnabled
        End Get
        Set(value As Boolean)
            _IsEnabled = value

            ' Enabling or disabling the column asks the query to refresh.
            LanzarSolicitudActualizar(Me, EventArgs.Empty)
        End Set
    End Property

    Private _Visible As Boolean = True

    ''' <summary>
    ''' Indicador de si la columna debe aparecer o no en la tabla
    ''' </summary>
    ''' <remarks>Al modificar establece un <see cref="RaiseColumnVisibilityChanged">evento</see></remarks>
    Public Property Visible As Boolean Implements IDisplayColumn.IsVisible
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            RaiseColumnVisibilityChanged()
        End Set
    End Property

    ''' <summary>
    ''' Indica si la columna está habilitada (<see cref="IsEnabled"/>) y visible (<see cref="Visible"/>)
    ''' </summary>
    ReadOnly Property IsUsable As Boolean Implements IDisplayColumn.IsUsable
        Get
            ' In a bundled query, a column whose bundle type is UnselectedByGrouping is not usable
            ' even when enabled and visible.
            Return IsEnabled AndAlso Visible AndAlso ((Not Query.IsBundled) OrElse BundleType() <> Sydadex.Sql.BundleType.UnselectedByGrouping)
        End Get
    End Property

    Public ReadOnly Property StringFormat As String
        Get
            ' Display format string of whichever format GetCurrentFormat resolves, or Nothing when
            ' it resolves none.
            Return GetCurrentFormat()?.DisplayFormat()
        End Get
    End Property

    Public ReadOnly Property IsImage As Boolean
        Get
            If Format.IsImage() Then Return True
            ' Without a format of its own, the column takes the image setting from the business
            ' item's format.
            If Format Is Nothing Then Return ExtensionesDeFormat.IsImage(BusinessItem()?.Format)
            Return False
        End Get
    End Property

    Public ReadOnly Property IsHyperLink As Boolean
        Get
            If Format.IsHyperlink() Then Return True
            ' Without a format of its own, the column takes the hyperlink setting from the
            ' business item's format.
            If Format Is Nothing Then Return ExtensionesDeFormat.IsHyperlink(BusinessItem()?.Format)
            Return False
        End Get
    End Property

    Private _BackgroundColor As NamedColor = Nothing

    Public Property BackgroundColor As NamedColor Implements IDisplayColumn.BackgroundColor
        Get
            ' An explicit color wins; otherwise the business item's color is used, and plain
            ' expressions have none.
            If _BackgroundColor IsNot Nothing Then Return _BackgroundColor
            If IsBusinessItem() Then Return BusinessItem().BackgroundColor
            Return Nothing
        End Get
        Set(value As NamedColor)
            _BackgroundColor = value
        End Set
    End Property

    Private _FontProperties As IFontProperties

    Public Property FontProperties As IFontProperties Implements IDisplayColumn.FontProperties
        Get
            ' Explicit font properties win; otherwise those of the business item, and plain
            ' expressions have none.
            If _FontProperties IsNot Nothing Then Return _FontProperties
            If IsBusinessItem() Then Return BusinessItem().FontProperties
            Return Nothing
        End Get
        Set(value As IFontProperties)
            _FontProperties = value
        End Set
    End Property

    Public ReadOnly Property ConditionalFormatting As String
        Get
            If IsBusinessItem() Then Return BusinessItem().ConditionalFormatting
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ActualAlignment As Alignment
        Get
            ' Auto resolves from the measure flag: measures align right, other columns align left.
            Return If(Alignment = Alignment.Auto, If(IsMeasure, Alignment.Right, Alignment.Left), Alignment)
        End Get
    End Property

    Property ShowHyperlink As Boolean Implements IQueryColumn.ShowHyperlink

    Private _CellDoubleClickAction As CellDoubleClickAction?

    Property CellDoubleClickAction As CellDoubleClickAction Implements IQueryColumn.CellDoubleClickAction
        Get
            ' A nullable backing field tells "never set" apart from an explicit None, so None set
            ' by hand still overrides the business item's action.
            If _CellDoubleClickAction IsNot Nothing Then Return CType(_CellDoubleClickAction, CellDoubleClickAction)
            If IsBusinessItem() Then Return BusinessItem.CellDoubleClickAction
            Return Common.CellDoubleClickAction.None
        End Get
        Set(value As CellDoubleClickAction)
            _CellDoubleClickAction = value
        End Set
    End Property

    Public ReadOnly Property IsHierarchicalDimension As Boolean
        Get
            Return IsBusinessItem() AndAlso BusinessItem().IsHierarchicalDimension
        End Get
    End Property

    Dim _IsHierarchyLevel As Boolean = True

    Public Property IsHierarchyLevel As Boolean Implements IQueryColumn.IsHierarchyLevel
        Get
            ' Measures are never hierarchy levels, whatever value is stored.
            Return If(IsMeasure, False, _IsHierarchyLevel)
        End Get
        Set(value As Boolean)
            _IsHierarchyLevel = value
        End Set
    End Property

    Public Event ChartSerieTypeChanged(sender As Object, e As EventArgs)

    Property ChartSerieType As Common.PanelType Implements IDisplayColumn.ChartSerieType
        Set(value As PanelType)
            _ChartSerieType = value
            ' Chart listeners are told about the series type change, but no query update is
            ' requested.
            RaiseEvent ChartSerieTypeChanged(Me, EventArgs.Empty)
        End Set
        Get
            Return _ChartSerieType
        End Get
    End Property
    Dim _ChartSerieType As PanelType

    Property ChartShowOnSecondaryAxis As Boolean Implements IDisplayColumn.ChartShowOnSecondaryAxis
        Set(value As Boolean)
            _ChartShowOnSecondaryAxis = value
            ' Unlike ChartSerieType, this also asks for an update, since the axis choice can
            ' change what is requested.
            RaiseEvent ChartSerieTypeChanged(Me, EventArgs.Empty)
            NotifySomePropertiesMightHaveChanges()
        End Set
        Get
            Return _ChartShowOnSecondaryAxis
        End Get
    End Property

    Dim _ChartShowOnSecondaryAxis As Boolean

    ''' <summary>
    ''' Ruta con el mapa que debe aparecer para filtrar por los elementos que engloba la columna (asociada a un atributo geográfico)
    ''' </summary>
    Public ReadOnly Property RutaDeMapa() As String
        Get
            ' Only geographic dimension business items provide a map path; any other column
            ' returns Nothing.
            Return If(EsDimensionGeografica(), BusinessItem().MapPath, Nothing)
        End Get
    End Property

    Public ReadOnly Property AttributoDeMapa() As String
        Get
            Return If(EsDimensionGeografica(), BusinessItem().MapAttribute, Nothing)
        End Get
    End Property

    Public ReadOnly Property AllowFiltering() As Boolean
        Get
            ' Only non-calculated, non-measure columns can be filtered.
            Return Not IsCalculated AndAlso Not IsMeasure
        End Get
    End Property

    Private _IsFilteringWhenSelected As Boolean = True

    Property IsFilteringWhenSelected As Boolean Implements IQueryColumn.IsFilteringWhenSelected
        Get
            Return _IsFilteringWhenSelected
        End Get
        Set(value As Boolean)
            _IsFilteringWhenSelected = value
            ' An update is needed only when the panel has a selection that this column could
            ' actually filter by.
            If Panel IsNot Nothing AndAlso Panel.TieneSeleccion AndAlso AllowFiltering Then NotifySomePropertiesMightHaveChanges()
        End Set
    End Property

    ''' <summary>
    ''' Función de agregación de la columna. Si se ha definido una manualmente, se utilizará, en caso contrario, se obtendrá automáticamente
    ''' </summary>
    Public ReadOnly Property ActualAggregationFunction As AggregationTypes
        Get
            ' Resolution order: explicit function, then the business item's function for
            ' non-calculated columns, then Sum for measures and None for the rest.
            If Me.AggregationFunction <> AggregationTypes.Default Then Return Me.AggregationFunction
            If Not IsCalculated AndAlso BusinessItem IsNot Nothing Then Return BusinessItem().ActualAggregationFunction

            Return If(IsMeasure, AggregationTypes.Sum, AggregationTypes.None)
        End Get
    End Property

    Public ReadOnly Property AtomizedForAggregation As Boolean
        Get
            ' True only for non-calculated measures with no explicit aggregation whose expression
            ' result cannot be aggregated directly; EvaluateTotal then totals the expression's
            ' parts instead.
            Return AggregationFunction = AggregationTypes.Default AndAlso
                   Not IsCalculated AndAlso
                   IsMeasure AndAlso
                   Not Expression.IsResultAggregable
        End Get
    End Property

    ''' <summary>
    ''' Indica si la expresión incluye la utilización de al menos un objeto de datos del usuario
    ''' </summary>
    Public ReadOnly Property UsesUserBusinessItems As Boolean
        Get
            ' Both conditions must hold: the catalog has the user business items folder and the
            ' expression uses at least one UserBusinessItem.
            Return (Catalog?.Items).EmptyIfNull.Any(Function(folder) folder.Guid = "UserBusinessItemsFolder") AndAlso (SydadexExpression?.SubBusinessItems).EmptyIfNull().Any(Function(bi) bi.[Is](Of UserBusinessItem)())
        End Get
    End Property

    Public ReadOnly Property EsColumnaDataInput() As Boolean
        Get
            Return DataInputType <> ColumnDataInputType.None
        End Get
    End Property

    Dim _RenreVoForFilter As String = Nothing

    Public Property RenreVoForFilter As String
        Get
            ' An explicit value wins; otherwise a business item with an Id column is filtered by
            ' that column's expression, and everything else by the column's own RenreVo.
            If _RenreVoForFilter IsNot Nothing Then Return _RenreVoForFilter
            If HasIdDefined() Then Return BusinessItem.IdColumn.RenreVo
            Return RenreVo()
        End Get
        Set(value As String)
            _RenreVoForFilter = value
        End Set
    End Property

    Public ReadOnly Property Catalog As ICommonCatalog
        Get
            Return Query?.Catalog
        End Get
    End Property

    ''' <summary>
    ''' Sibling collection assigned by SetParent; ReplaceOldReferencesToMeWhenNeeded and
    ''' ReferencedColumn look up the other columns through it.
    ''' </summary>
    Public ReadOnly Property Columns As QueryColumnCollection
    Public Function Panel() As DataPanel
        Return Query?.Panel
    End Function
    Protected _Query As Query
    Public ReadOnly Property Query As Query
        Get
            Return _Query
        End Get
    End Property
    Private _Bundle As BundleColumn

    Public Property Bundle As BundleColumn Implements IQueryColumn.Bundle
        Get
            Return _Bundle
        End Get
        Set(value As BundleColumn)
            ' Evaluated before the assignment so it reflects the query as it was: not bundled and
            ' with no bundled columns. In that case the query is turned into a bundled one once
            ' the new bundle is in place.
            Dim returnToDefaultBundle = Query IsNot Nothing AndAlso Query.BundledColumns.IsNullOrEmpty AndAlso Not Query.IsBundled
            _Bundle = value
            RaiseBundleChanged()
            If returnToDefaultBundle Then Query.IsBundled = True
        End Set
    End Property

    Property IsExcelReplicationColumn As Boolean Implements IQueryColumn.IsExcelReplicationColumn

    Public Sub New()
    End Sub

    Protected Sub New(ByVal consulta As Query)
        _Query = consulta
        ' Filters need the query as parent expression so their names resolve in the query's
        ' context.
        Filters.ParentExpression = consulta
    End Sub

    Protected Sub New(ByVal consulta As Query, ByVal nombre As String, ByVal expr As IExpression)
        Me.New(consulta)
        ' A missing expression becomes an empty SydadexExpression, so the expression is always set
        ' once after construction.
        expr = If(expr, New SydadexExpression)
        Expression = expr
        ' The alias is set after the expression, and the setter turns the automatic alias off;
        ' subclasses wanting an automatic name must switch it back on afterwards.
        [Alias] = nombre
    End Sub

    Public Sub New(ByVal consulta As Query, ByVal o As ICommonBusinessItem)
        Me.New(consulta, o.NameWithGuid(), New SydadexExpression(o))
        ' Must come after the chained constructor, whose Alias assignment turned the automatic
        ' alias off; from here on Alias returns the generated localized name.
        IsAutomaticAlias = True
        IsCalculated = False

        WrapText = o.WrapText
    End Sub

    Public Sub New(ByVal consulta As Query, ByVal nombre As String)
        Me.New(consulta, nombre, Nothing)
        ' The expression was already assigned with UsesCatalog True because IsCalculated was still
        ' False; this setter turns catalog usage off.
        IsCalculated = True
    End Sub

    Public Sub New(ByVal consulta As Query, ByVal c As QueryColumn)
        Me.New(consulta)
        ' Copies the source column through a serialize and deserialize round trip, so the copy
        ' belongs to the new query rather than sharing the source's expression instance.
        SydadexDeserializeInto(c.SydadexSerialize(), Me)
    End Sub

    Public Sub New(ByVal consulta As Query, ByVal c As ISydadexColumn)
        Me.New(consulta)
        [Alias] = c.Alias
        IsCalculated = c.IsCalculated

        If c.Expression IsNot Nothing Then Expression = c.Expression

        ' The alias counts as automatic only when it equals the generated name for the expression
        ' just assigned; that call also caches the generated name.
        IsAutomaticAlias = [Alias] = AutomaticColumnName()
    End Sub

    Friend Sub UpdateCatalog()
        ' Calculated columns do not use the catalog, so only non-calculated columns move their
        ' expression and filters to the new catalog.
        If Not IsCalculated Then
            SydadexExpression.ChangeCatalog(Catalog)
            Filters.ChangeCatalog(Catalog)
        End If
    End Sub

    ''' <summary>
    ''' Automatically generated name. Immutable
    ''' </summary>
    ''' <remarks>Only used for automatic alias and FieldName property</remarks>
    Private _AutomaticImmutableColumnName As String
    ''' <summary>
    ''' Automatically generated name, using current language locale.
    ''' </summary>
    ''' <remarks>Only used for column name by default.</remarks>
    Private _AutomaticColumnName As String

    ''' <summary>
    ''' Clears both cached names so the next read regenerates them, for example after the
    ''' expression, filters or catalog change.
    ''' </summary>
    Sub ForgetNombreAutomatico()
        _AutomaticImmutableColumnName = Nothing
        _AutomaticColumnName = Nothing
    End Sub

    Private Function AutomaticImmutableColumnName() As String
        ' Language-independent variant, generated once and cached until ForgetNombreAutomatico.
        Return _AutomaticImmutableColumnName.SetIfNull(Function() GetAutomaticColumnName(False))
    End Function

    Private Function AutomaticColumnName() As String
        ' Localized variant, generated once and cached until ForgetNombreAutomatico.
        Return _AutomaticColumnName.SetIfNull(Function() GetAutomaticColumnName())
    End Function

    ''' <summary>
    ''' Get the non-repeated name for a column present in this collection. If <paramref name="localized"/> is <c>true</c>, new name is localized (current NLS language), otherwise it's  immutable.
    ''' </summary>
    Function GetAutomaticColumnName(Optional localized As Boolean = True) As String
        ' Calculated columns build their name without a catalog, matching their expression's lack
        ' of catalog usage.
        Dim cat = If(IsCalculated, Nothing, Catalog)
        Dim name As String
        If BusinessItem() IsNot Nothing Then
            name = BusinessItem.GetValidShortName(cat, localized)
        Else
            name = SqlGetName(ExpressionSql, cat)
        End If

        If Not Filters.IsNullOrEmpty Then
            ' Filtered columns get a short text of the filter appended, so "Sales" filtered
            ' becomes "Sales " followed by the filter's short string.
            Return $"{name} {Filters.ShortStringForColumnName(localized)}"
        End If

        Return name
    End Function

    ''' <summary>
    ''' Tries each OperationsWithCustomName pattern in enumeration order; the first pattern the SQL
    ''' text matches supplies the arguments, each converted to a name through NameOf and placed into
    ''' that value's description format. Otherwise the whole text is named through NameOf, and text
    ''' that cannot be parsed gives "&lt;--&gt;".
    ''' </summary>
    Private Function SqlGetName(sqlText As String, cat As ICommonCatalog) As String
        Dim context = CreateEngineContext()
        For Each opWithCustomName As OperationsWithCustomName In GetType(OperationsWithCustomName).GetEnumerationValues
            Dim pattern = opWithCustomName.GetEnumAttributeOnce(Of PatternAttribute).Pattern
            Dim params = sqlText.UnFormat(pattern, True)
            If params.IsNotNullOrEmpty Then
                Return String.Format(opWithCustomName.DescriptionAttribute(), params _
                    .Select(Function(item) $"NameOf({item})".ToExpression(cat).Evaluate(context)) _
                    .ToArray)
            End If
        Next
        Dim expr = $"NameOf({sqlText})".TryToExpression(cat)
        Return If(expr Is Nothing, "<-->", expr.Evaluate(context).ToString)
    End Function

    Friend Sub SetParent(ByVal cols As QueryColumnCollection)
        ' The collection and query are stored before reparenting the filters and the expression,
        ' since both take the query from the Query property.
        _Columns = cols
        _Query = cols.Query
        Filters.ParentExpression = Query
        If SydadexExpression IsNot Nothing Then SydadexExpression.ParentExpression = Query
    End Sub

    Private Sub ReplaceOldReferencesToMeWhenNeeded(oldName As String, newName As String)

        ' The query's own references are rewritten at once. Other columns only queue the
        ' rename, and it is applied the next time their SydadexExpression is read.
        Query.ReplaceReferences(oldName, newName)

        For Each c In Columns.ColumnsWithReferenceTo(oldName)
            c._ReferencesToReplace.Add(oldName, newName)
        Next
    End Sub

    ''' <summary>
    ''' Se ha modificado bien la expresión, bien el catálogo utilizado, Limpiaremos los elementos con caché
    ''' </summary>
    Sub ForgetExpressionInformation()
        ' Clears every cached value that depends on the expression or catalog: compatibility
        ' results, automatic names, custom sort check, measure flag, catalog-free expression and
        ' column references.
        DicObjetosCompatibles.Clear()
        ForgetNombreAutomatico()
        MemTieneOrdenacionPersonalizada.Forget()
        MemIsMeasure.Forget()
        MemExpressionWithoutCatalog.Forget()
        MemColumnReferences.Forget()
    End Sub

    Function HyperlinkRenreVo() As String
        Return BusinessItem()?.Hyperlink?.RenreVo
    End Function

    Friend Function OrderBy() As String
        ' Only a positive OrderByPosition produces an ORDER BY term, for example the FieldName
        ' passed through Encorcheta followed by " DESC" when descending; zero or negative gives an
        ' empty string.
        If OrderByPosition > 0 Then
            Return If(IsDescending, Encorcheta(FieldName) & " DESC", Encorcheta(FieldName))
        End If
        Return String.Empty
    End Function

    Public Function EsDimensionGeografica() As Boolean
        Return IsBusinessItem() AndAlso BusinessItem.IsGeographyDimension
    End Function

    Function ListadoDeCoordenadas() As IEnumerable(Of Coordinate)
        Return If(IsBusinessItem(), BusinessItem.ListadoDeCoordenadas, Nothing)
    End Function

    Function GetCurrentFormat() As IFormat
        ' Resolution order: explicit format, then the business item's current format, then an
        ' alias containing "€" gives a currency format and one containing "%" a percentage format,
        ' and otherwise the expression's default format.
        If Format IsNot Nothing Then
            Return Format
        ElseIf IsBusinessItem() Then
            Return BusinessItem.GetCurrentFormat(CreateEngineContext)
        ElseIf Me.Alias.Contains("€") Then
            Return New CurrencyFormat("2")
        ElseIf Me.Alias.Contains("%") Then
            Return New PercentageFormat
        Else
            Return SydadexExpression.DefaultStringFormat(CreateEngineContext).ToFormat
        End If
    End Function

    ''' <summary>
    ''' Devuelve un <see cref="System.Type" /> indicado el tipo de datos de esta columna
    ''' </summary>
    Function DataType() As Type
        Return SydadexExpression?.DataType(CreateEngineContext)
    End Function

    Function BusinessItem() As ICommonBusinessItem
        Return SydadexExpression?.BusinessItem
    End Function

    Function IsBusinessItem() As Boolean
        Return BusinessItem IsNot Nothing
    End Function

    ReadOnly Property HasListOfValues() As Boolean Implements IColumnBase.HasListOfValues
        Get
            Return IsBusinessItem() AndAlso BusinessItem.HasListOfValues
        End Get
    End Property

    Public ReadOnly Property ListOfValues() As List(Of Object) Implements IDisplayColumn.ListOfValues
        Get
            Return BusinessItem.TryListOfValues
        End Get
    End Property

    Public Function HasHyperlinkFieldDefined() As Boolean
        Return IsBusinessItem() AndAlso BusinessItem().Hyperlink IsNot Nothing
    End Function

    Function HasIdDefined() As Boolean
        Return IsBusinessItem() AndAlso BusinessItem().IdColumn IsNot Nothing
    End Function

    ''' <summary>
    ''' Almacena la primera vez que se comprueba si la columna de negocio tiene ordenación personalizada
    ''' </summary>
    Private MemTieneOrdenacionPersonalizada As New Memorizer(Of Boolean)

    Function TieneOrdenacionPersonalizada() As Boolean
        Return MemTieneOrdenacionPersonalizada.GetOrAdd(Function() OrdenacionPersonalizada() IsNot Nothing)
    End Function

    ''' <summary>
    ''' Devuelve la ordenación personalizada vinculada a la columna (de existir), o Nothing en caso contrario
    ''' </summary>
    Function OrdenacionPersonalizada() As List(Of Object)
        Dim expr = SydadexExpression
        ' A custom order exists only when the business item has a list of values and a LovOrderBy;
        ' the list of values then serves as the sort order.
        Return If(HasListOfValues AndAlso expr.BusinessItem.LovOrderBy IsNot Nothing, ListOfValues, Nothing)
    End Function

    Function CompararValoresDeOrdenacionPersonalizada(value1 As Object, value2 As Object) As Integer
        Dim personalizedSorting = OrdenacionPersonalizada()
        ' Values are compared by their position in the custom list; a value missing from the list
        ' gets IndexOf -1 and sorts before every listed value. With the list Low, Mid, High,
        ' comparing High with Low gives 2 against 0, a positive result.
        Return Comparer(Of Integer).Default.Compare(personalizedSorting.IndexOf(value1), personalizedSorting.IndexOf(value2))
    End Function

    Function ConsultaBloqueada() As Object
        ' Returns the inverse of the query's AllowChanges as a boxed Boolean.
        Return Not Query.AllowChanges
    End Function

    ''' <summary>
    ''' Almacena las comprobaciones de compatibilidad entre objetos para esta columna
    ''' </summary>
    Private ReadOnly DicObjetosCompatibles As New Concurrent.ConcurrentDictionary(Of IExpression, Boolean)

    Function EsCompatibleCon(ByVal objetoFiltrado As IExpression) As Boolean
        Dim queryCatalog = Query.Catalog
        ' Without a catalog nothing is compatible, and that answer is not cached, so checks made
        ' after a catalog is set are computed afresh.
        If queryCatalog Is Nothing Then Return False

        ' Results are cached per filtered expression until ForgetExpressionInformation. A business
        ' item defined as a variable, or an expression that is itself a variable, is first turned
        ' into its variable expression before the catalog looks for a path.
        Return DicObjetosCompatibles.GetOrAdd(objetoFiltrado, Function()
                                                                  Dim context = CreateEngineContext()
                                                                  If BusinessItem()?.Definition?.IsVariableName() Then
                                                                      Dim expresion = VariableExpression(BusinessItem.Definition, context)

                                                                      Return queryCatalog.ExisteCamino(expresion, objetoFiltrado)
                                                                  ElseIf SydadexExpression.IsVariableName Then

                                                                      Dim expresion = VariableExpression(SydadexExpression, context)

                                                                      Return queryCatalog.ExisteCamino(expresion, objetoFiltrado)
                                                                  Else
                                                                      Return queryCatalog.ExisteCamino(Expression, objetoFiltrado)
                                                                  End If

                                                              End Function)
    End Function

    Function EsCompatibleCon(ByVal bi As ICommonBusinessItem) As Boolean
        Return EsCompatibleCon(bi?.Definition)
    End Function

    Sub SustituirObjeto(ByVal o As ICommonBusinessItem)
        ' Folders and filters cannot take the place of the column's expression, so they are
        ' ignored.
        If o.EsCarpeta OrElse o.EsFiltro Then Exit Sub
        ' Replaces the expression's value rather than the instance, which may be assigned only
        ' once; the resulting change event clears the caches.
        SydadexExpression.Value = o
    End Sub

    Overridable Sub AgregarObjeto(ByVal o As ICommonBusinessItem)
        ' Folders and filters cannot become columns, so they are ignored.
        If o.EsCarpeta OrElse o.EsFiltro Then Exit Sub
        Columns.InsertColumnaAfter(Me, o)
    End Sub

    Sub Eliminar()
        Columns.Remove(Me)
    End Sub

    ''' <summary>
    ''' Expresión almacenada sin catálogo. Reservada para poder acceder a las columnas a las que hace referencia (y compararlas con otras)
    ''' </summary>
    Private ReadOnly MemExpressionWithoutCatalog As New Memorizer(Of IExpression)

    Private Function ExpressionWithoutCatalog() As IExpression
        ' Re-parsing the RenreVo text without a catalog leaves the referenced names as plain
        ' variables, which ColumnReferences reads.
        Return MemExpressionWithoutCatalog.GetOrAdd(Function() SydadexExpression.RenreVo.TryToExpression(Nothing))
    End Function

    Private ReadOnly MemColumnReferences As New Memorizer(Of List(Of String))

    Private Function ColumnReferences() As List(Of String)
        Return MemColumnReferences.GetOrAdd(Function()
                                                ' Collects the names of the variables referenced by
                                                ' the expression, with brackets removed; an
                                                ' expression with no variables gives Nothing rather
                                                ' than an empty list.
                                                Dim names = (ExpressionWithoutCatalog()?.SqlVariables).EmptyIfNull.Select(Function(v) Desencorcheta(v)).ToList
                                                If names.Count <> 0 Then Return names
                                                Return Nothing
                                            End Function)
    End Function

    Private _CheckingReferences As Boolean

    Private ReadOnly Property ReferencesOnlyMeasureColumns As Boolean
        Get
            ' Only plain, unfiltered, non-business-item expressions qualify. The reentrancy flag
            ' breaks cycles: if A references B and B references A, B asking for A's IsMeasure
            ' finds A's flag set and gets False instead of recursing forever.
            If IsCalculated OrElse Filters.Predicados.IsNotNullOrEmpty OrElse _CheckingReferences OrElse IsBusinessItem() Then Return False
            Dim existingNames = ColumnReferences()
            If existingNames Is Nothing Then Return False
            _CheckingReferences = True
            Try
                ' Every referenced name must resolve to a sibling column that is a measure; a name
                ' that does not resolve makes the result False.
                Return existingNames.All(Function(name)
                                             Dim c = ReferencedColumn(name)
                                             Return c IsNot Nothing AndAlso c.IsMeasure
                                         End Function)
            Finally
                _CheckingReferences = False
            End Try
        End Get
    End Property

    Private Function ReferencedColumn(name As String) As QueryColumn
        ' The column itself is excluded so an expression cannot resolve a reference to itself.
        Dim candidateColumns = Columns.EmptyIfNull.Where(Function(c) c IsNot Me).ToList
        Dim column = candidateColumns.FirstOrDefault(Function(c) c.FieldName.EsEquivalente(name))
        ' Falls back to matching an unfiltered business-item column by its NameWithGuid without
        ' brackets, for references written against the business item instead of the column name.
        If column Is Nothing Then column = candidateColumns.FirstOrDefault(Function(c) c.IsBusinessItem AndAlso c.Filters.Predicados.IsNullOrEmpty AndAlso c.BusinessItem.NameWithGuid.Desencorcheta.EsEquivalente(name))

        Return column
    End Function

    Function EvaluateTotal(rows As IEnumerable(Of DataRow)) As Object
        ' No rows means no total.
        If rows.Count = 0 Then Return Nothing
        ' Calculated columns, and plain expressions over measures, are totalled by evaluating the
        ' expression over the totals of the referenced columns, not by aggregating row values. For
        ' Margin = Profit / Sales with totals 30 and 120, the total is 0.25 rather than a sum of
        ' per-row ratios.
        If AggregationFunction = AggregationTypes.Default AndAlso (IsCalculated OrElse ReferencesOnlyMeasureColumns) Then
            Dim expr = If(IsCalculated, Expression, ExpressionWithoutCatalog())
            Dim expDic = New ExpressionDictionary
            For Each varName In expr.SqlVariables
                Dim originalName = varName.Desencorcheta
                ' Each reference is totalled recursively; an unresolved name is stored as a null
                ' value.
                Dim value = ReferencedColumn(originalName)?.EvaluateTotal(rows)
                expDic.SetItemOrNull(originalName, value)
            Next
            Dim valor = expr.TryEvaluate(expDic)
            ' An undefined evaluation result is reported as Nothing.
            If valor Is Undefined.Value Then Return Nothing
            Return valor
        ElseIf AtomizedForAggregation Then
            ' Each atom of the split expression is summed over the rows from its own data table
            ' column, and the expression is then evaluated on those sums.
            Dim atomized = Expression.AtomizeForAggregation
            Dim expDic = New ExpressionDictionary
            For Each varName In atomized.Bag.Keys
                Dim value = rows.First.Table.GetColumnByName(varName)?.Sum(rows)
                expDic.SetItemOrNull(varName, value)
            Next
            Dim valor = atomized.ToExpression.TryEvaluate(expDic)
            If valor Is Undefined.Value Then Return Nothing
            Return valor
        Else
            ' Otherwise the column's own data column is aggregated with ActualAggregationFunction;
            ' a table without a column named FieldName yields Nothing.
            Dim col = rows.First.Table.GetColumnByName(FieldName)
            If col IsNot Nothing Then
                Dim func = ActualAggregationFunction
                Return col.Aggregate(func, rows)
            Else
                Return Nothing
            End If
        End If
    End Function

    Function EvaluateTotal(dt As DataTable) As Object
        Return EvaluateTotal(dt.DataRows())
    End Function

    ''' <summary>
    ''' Returns the current context of the column
    ''' </summary>
    Overridable Function CreateEngineContext() As EngineContext
        ' Uses the dashboard's context when the panel has one, and otherwise a new default
        ' context.
        Return {Panel()?.Dashboard?.EngineContext, New EngineContext}.FirstNotNull(Of EngineContext)()
    End Function

    ''' <summary>
    ''' Establece o devuelve el tipo de filtro que se va a aplicar sobre los datos en la consulta
    ''' </summary>
    Public Property FilterType As FilterType = Nothing Implements IQueryColumn.FilterType

    ReadOnly Property ActualFilterType As Sql.FilterType
        Get
            ' Any FilterType other than its zero default wins; next comes the catalog's default
            ' when it is non-zero, and Principal otherwise.
            If FilterType Then Return FilterType
            Return If(Catalog IsNot Nothing AndAlso Catalog.DefaultFilterTypeForColumns, Catalog.DefaultFilterTypeForColumns, FilterType.Principal)
        End Get
    End Property

    Overridable Function RenreVo() As String
        Dim fullExpresion = FullExpressionRenreVo()
        ' Calculated columns get the "CALCULATE " prefix in front of their full expression text.
        Return If(IsCalculated, "CALCULATE " & fullExpresion, fullExpresion)
    End Function

    Private Function ExpressionSql() As String
        ' Calculated columns give text without guids, expressions using user business items are
        ' transpiled, and all others give their RenreVo.
        If IsCalculated Then
            Return SydadexExpression.RenreVoWithoutGuids
        ElseIf UsesUserBusinessItems Then
            Return SydadexExpression.TranspileExpression()
        Else
            Return SydadexExpression.RenreVo()
        End If
    End Function

    Private Function FullExpressionRenreVo() As String
        Dim result = ExpressionSql()
        If Filters.Predicados.IsNullOrEmpty Then
            Return result
        End If
        ' A plain expression is wrapped in parentheses so the filter applies to the whole
        ' expression; for example a + b filtered becomes "(a + b)", the filter type text, then the
        ' filters in parentheses.
        If Not IsBusinessItem() Then result = $"({result})"
        Return $"{result} {ActualFilterType.RenreVo()} ({Filters.RenreVo()})"
    End Function

    Public Event ColumnaOrdenada As EventHandler

    Sub RaiseColumnaOrdenada()
        RaiseEvent ColumnaOrdenada(Me, EventArgs.Empty)
    End Sub

    Public Event VisibilityChanged As EventHandler

    Sub RaiseColumnVisibilityChanged()
        RaiseEvent VisibilityChanged(Me, EventArgs.Empty)
    End Sub

    Public Event CalculatedColumnIsMeasureChanged As EventHandler

    Sub RaiseCalculatedColumnIsMeasureChanged()
        RaiseEvent CalculatedColumnIsMeasureChanged(Me, EventArgs.Empty)
    End Sub

    Public Event RequestUpdateEvent As EventHandler Implements IActualizador.RequestUpdateEvent

    Protected Sub LanzarSolicitudActualizar(sender As Object, e As EventArgs)
        ' Requests are dropped while queued renames are applied in the SydadexExpression getter.
        If _UpdatingExpression Then Return
        RaiseEvent RequestUpdateEvent(sender, e)
    End Sub

    Event BundleChangedEvent As EventHandler


    Private Sub RaiseBundleChanged()
        RaiseEvent BundleChangedEvent(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Modificado un aspecto secundario de la columna, que no debería modificar la validez de la columna 
    ''' </summary>
    ''' <remarks>En caso de haber modificado un aspecto primario, se debe utilizar <see cref="OnExpressionChanged()"/></remarks>
    Private Sub NotifySomePropertiesMightHaveChanges(sender As Object, e As EventArgs)
        LanzarSolicitudActualizar(sender, e)
    End Sub

    ''' <summary>
    ''' For secondary changes; expression changes go through OnExpressionChanged so the caches are
    ''' also cleared.
    ''' </summary>
    Sub NotifySomePropertiesMightHaveChanges()
        NotifySomePropertiesMightHaveChanges(Me, EventArgs.Empty)
    End Sub

    Public Function ActualBundle() As BundleColumn
        ' An explicit bundle wins; in a bundled query the default is computed on every call, and
        ' in an unbundled query there is none.
        If Bundle IsNot Nothing Then Return Bundle
        If Query.IsBundled Then Return CalculateDefaultBundle()
        Return Nothing
    End Function

    Public Function CalculateDefaultBundle() As BundleColumn
        If IsCalculated Then
            ' A calculated expression whose transpiled text contains OVER keeps every dimension
            ' value; other calculated columns aggregate with Sum without expanding.
            If Expression.TranspileExpression.ToString.Contains("OVER") Then
                Return New BundleColumn With {.BundleType = Sydadex.Sql.BundleType.FullDimension}
            Else
                Return New BundleColumn With {.BundleType = Sydadex.Sql.BundleType.AggregateWithoutExpansion, .AggregationFunction = Common.AggregationFunction.Sum}
            End If
        End If
        ' Measures aggregate with Sum, and every other column keeps the full dimension.
        If IsMeasure Then
            Return New BundleColumn With {.BundleType = Sydadex.Sql.BundleType.AggregateWithoutExpansion, .AggregationFunction = Common.AggregationFunction.Sum}
        End If
        Return New BundleColumn With {.BundleType = Sydadex.Sql.BundleType.FullDimension}
    End Function

    Public Function BundleType() As Sql.BundleType?
        Return ActualBundle()?.BundleType
    End Function

    Public Sub SetBundleType(bundleType As Sql.BundleType)
        SetBundleType(bundleType, Common.AggregationFunction.Sum)
    End Sub
    Public Sub SetBundleType(bundleType As Sql.BundleType, aggregation As AggregationFunction)
        ' None removes the explicit bundle, so ActualBundle falls back to the default.
        If bundleType = Sydadex.Sql.BundleType.None Then
            Bundle = Nothing
        ElseIf Bundle Is Nothing Then
            ' Through the Bundle setter this already raises the bundle event, which
            ' RaiseBundleChanged below raises again, so listeners can see it twice in one call.
            Bundle = New BundleColumn With {.BundleType = bundleType, .AggregationFunction = aggregation}
        Else
            Bundle.BundleType = bundleType
            Bundle.AggregationFunction = aggregation
        End If
        ' UnselectedByGrouping hides the column and any other type shows it; the Visible setter
        ' raises the visibility event each time.
        Visible = bundleType <> Sydadex.Sql.BundleType.UnselectedByGrouping
        RaiseBundleChanged()
    End Sub

    Public Function GetValue(Of T)(row As DataRow) As T
        ' Rows are read by Alias, not FieldName, so the table must carry a column with that exact
        ' name.
        NotExpectedException.Assert(row.Table.ColumnNames.Contains([Alias]), "Problema imprevisto.")
        ' The cell value is converted to T on return; DBNull or an incompatible value may fail
        ' that conversion.
        Return row([Alias])
    End Function

End Class
