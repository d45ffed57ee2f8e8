' Models a query built in the designer and turns it into SQL text with SELECT, columns, FROM
' DATABASE, WHERE, QUALIFY and ORDER BY sections. The query holds a column collection, a predicate
' tree, an optional final filter rendered as QUALIFY, an optional top filter and bundle settings.
' Changes to the columns, to the predicates and to several of its own setters all lead to
' RequestUpdateEvent, which is held back between BeginUpdate and EndUpdate. The catalog is taken
' from the owning panel when the panel has one, and UpdateCatalog pushes it down to columns and
' predicates. Column renames aimed at the final filter are queued and applied only on the next
' read of FinalFilter.
Imports System.Text
Imports Sydadex.Sql

''' <summary>
''' Clase que modela una consulta lógica construida por el usuario a través de las cubeticas del diseñador
''' </summary>
Public Class Query
    Implements IExpression, IQuery, IActualizador, IExpressionParent

#Region "Propiedades"

    ''' <summary>
    ''' Panel que contiene esta consulta
    ''' Si no se establece se puede entender como Nothing
    ''' </summary>
    Public Property Panel As DataPanel

    ''' <summary>
    ''' A query with no panel always allows changes; otherwise the panel decides.
    ''' </summary>
    Public Overridable ReadOnly Property AllowChanges As Boolean
        Get
            If Panel Is Nothing Then Return True
            Return Panel.AllowChangesOnQuery
        End Get
    End Property

    Public Property ParameterDependent As IParameterDependent Implements IExpressionParent.ParameterDependent
    Public Property Name As String

    Private _HideRowsWithoutData As Boolean
    ''' <summary>
    ''' The setter raises RequestUpdate on every assignment, even when the value is unchanged,
    ''' unlike IsSelectAll.
    ''' </summary>
    Public Property HideRowsWithoutData As Boolean
        Get
            Return _HideRowsWithoutData
        End Get
        Set(ByVal value As Boolean)
            _HideRowsWithoutData = value
            RaiseRequestUpdate()
        End Set
    End Property

    Private _IsSelectAll As Boolean
    Public Property IsSelectAll As Boolean
        Get
            Return _IsSelectAll
        End Get
        Set(ByVal value As Boolean)
            If value <> _IsSelectAll Then
                _IsSelectAll = value
                RaiseRequestUpdate()
            End If
        End Set
    End Property

    Public Property IsSelectDistinct As Boolean

    Public Event TopFilterChanged As EventHandler

    Private _TopFilter As TopFilter
    ''' <summary>
    ''' Both events are raised on every assignment, including Nothing and the same instance.
    ''' </summary>
    Public Property TopFilter As TopFilter
        Get
            Return _TopFilter
        End Get
        Set(value As TopFilter)
            _TopFilter = value
            RaiseEvent TopFilterChanged(Me, EventArgs.Empty)
            RaiseRequestUpdate(Me, EventArgs.Empty)
        End Set
    End Property

    Public ReadOnly Property IsUsingTopFilter As Boolean
        Get
            Return TopFilter IsNot Nothing AndAlso TopFilter.IsEnabled
        End Get
    End Property

    ''' <summary>
    ''' With no predicate tree the getter yields Nothing and the setter discards the value.
    ''' </summary>
    Private Property IQuery_Predicates As IEnumerable(Of IQueryPredicateBase) Implements IQuery.Predicates
        Get
            Return Predicates?.SubPredicates
        End Get
        Set(value As IEnumerable(Of IQueryPredicateBase))
            If Predicates IsNot Nothing Then
                Predicates.SubPredicates = value
            End If
        End Set
    End Property

    Public Event CatalogoCambiado As EventHandler Implements IExpression.CatalogoCambiado

    Private Property IExpression_Catalog() As ICatalog Implements IExpression.Catalog
        Get
            Return Catalog
        End Get
        Set(ByVal value As ICatalog)
            Catalog = value
        End Set
    End Property

    Private _Catalog As ICommonCatalog
    ''' <summary>
    ''' Este catalogo es una referencia al catalogo que utiliza el panel.
    ''' </summary>
    Public Overridable Property Catalog As ICommonCatalog Implements IExpressionParent.Catalog
        Get
            If Panel?.Catalogo IsNot Nothing Then
                Return Panel?.Catalogo
            End If

            Return _Catalog
        End Get
        Set(ByVal value As ICommonCatalog)
            _Catalog = value
            UpdateCatalog()
            RaiseEvent CatalogoCambiado(Me, EventArgs.Empty)
        End Set
    End Property

    Private _IsUpdatingCatalog As Boolean
    ''' <summary>
    ''' Called from the Catalog setter, so any catalog assignment re-aliases the columns, updates
    ''' column catalogs, moves the predicates to the catalog and disables failing columns.
    ''' </summary>
    Public Sub UpdateCatalog()
        ' para evitar que se ejecute el código dos veces, mientras se está
        ' actualizando, y para evitar recursividad infinita
        If _IsUpdatingCatalog Then
            Return
        End If
        _IsUpdatingCatalog = True

        CalculateAliases(Columns)

        ' When the panel supplies a different catalog, assigning it through the setter stores it
        ' in _Catalog and raises CatalogoCambiado; the nested UpdateCatalog call returns at once
        ' because the flag is still set.
        If Catalog IsNot _Catalog Then
            Catalog = Catalog
        End If

        Sydadex.Sql.LogTime.Log($"UpdateCatalogColumns ({Panel?.Name})", Sub()
                                                                           Columns.UpdateCatalog()
                                                                       End Sub)

        Predicates.ChangeCatalog(Catalog)

        ForgetAutomaticColumnsNames(Columns)

        DisableColumnsWithErrors()

        ' Cleared only on normal exit; if a step throws, the flag stays set and later calls return
        ' without doing anything.
        _IsUpdatingCatalog = False
    End Sub

#End Region

#Region "Predicates"

    ''' <summary>
    ''' Declared WithEvents so that RaiseRequestUpdate keeps handling the events of whatever tree is
    ''' assigned here, including the one replaced while reading an ISydadexConsulta.
    ''' </summary>
    Private WithEvents _Predicates As MultiPredicate
    Public ReadOnly Property Predicates As MultiPredicate
        Get
            Return _Predicates
        End Get
    End Property

#End Region

#Region "Columns"

    Private Property IQuery_Columns As IEnumerable(Of IQueryColumn) Implements IQuery.Columns
        Get
            Return Columns
        End Get
        Set(value As IEnumerable(Of IQueryColumn))
            ' Accepts only QueryColumn instances; the Cast throws on any other IQueryColumn
            ' implementation.
            Columns = NewColumnCollection(value.Cast(Of QueryColumn))
        End Set
    End Property

    ''' <summary>
    ''' WithEvents means assigning a new collection moves the RequestUpdate and BundleChanged
    ''' handlers to it.
    ''' </summary>
    Private WithEvents _Columns As QueryColumnCollection
    Public Property Columns As QueryColumnCollection
        Get
            Return _Columns
        End Get
        Protected Set(value As QueryColumnCollection)
            _Columns = value
        End Set
    End Property

    Protected Overridable Function NewColumnCollection() As QueryColumnCollection
        Return New QueryColumnCollection(Me)
    End Function

    Protected Overridable Function NewColumnCollection(cols As IEnumerable(Of IQueryColumn)) As QueryColumnCollection
        Return New QueryColumnCollection(Me, cols)
    End Function

    Public ReadOnly Property NumIndicadores As Integer
        Get
            If Columns IsNot Nothing Then
                Return Columns.Indicadores.Count
            Else
                Return 0
            End If
        End Get
    End Property

#End Region

#Region "FinalFilter"

    Private _UpdatingFinalFilter As Boolean

    Private _FinalFilter As FinalFilter
    Public Property FinalFilter As FinalFilter Implements IQuery.FinalFilter
        Get
            ' While this flag is set, OnFinalFilterChanged returns without raising events, so
            ' applying queued renames on read does not report a change.
            _UpdatingFinalFilter = True

            ' Renames queued by ReplaceReferencesOnFinalFilter are applied here in one pass and
            ' the queue is emptied, so each rename is applied once.
            If _FinalFilter?.Expression IsNot Nothing AndAlso _ReferencesToReplace.Count > 0 Then
                _FinalFilter.Expression.Value = _FinalFilter.Expression.Rename(_ReferencesToReplace)
                _ReferencesToReplace.Clear()
            End If

            _UpdatingFinalFilter = False

            Return _FinalFilter
        End Get
        Set(ByVal value As FinalFilter)
            ' A filter without an expression is stored as Nothing, and assigning the current
            ' instance again returns without raising events.
            If value?.Expression Is Nothing Then
                value = Nothing
            End If
            If value Is _FinalFilter Then
                Return
            End If
            _FinalFilter = value
            If _FinalFilter IsNot Nothing Then
                ' The filter expression is reparented to this query and does not use the catalog
                ' directly.
                FinalFilterExpression.UsesCatalog = False
                FinalFilterExpression.ParentExpression = Me
            End If
            OnFinalFilterChanged()
        End Set
    End Property

    Public ReadOnly Property FinalFilterExpression As SydadexExpression
        Get
            Return FinalFilter?.Expression
        End Get
    End Property

    ''' <summary>
    ''' The top filter is renamed at once; the final filter rename is only queued.
    ''' </summary>
    Friend Sub ReplaceReferences(oldName As String, newName As String)
        If TopFilter IsNot Nothing Then
            TopFilter.ReplaceColumnName(oldName, newName)
        End If

        ReplaceReferencesOnFinalFilter(oldName, newName)
    End Sub

    Private _ReferencesToReplace As New StringDictionary(Of String)

    Friend Sub ReplaceReferencesOnFinalFilter(oldName As String, newName As String)
        If FinalFilterExpression IsNot Nothing Then
            ' Nothing is queued when there is no final filter expression, so a filter assigned
            ' later never sees the rename.
            _ReferencesToReplace.Add(oldName, newName)
        End If
    End Sub

#End Region

    Public Sub New()
        _Predicates = New MultiPredicate With {.ParentExpression = Me}
        _Columns = NewColumnCollection()
    End Sub

    ''' <summary>
    ''' Columns and predicates are created before the parsed values are copied, because
    ''' GetValuesFromISydadexConsulta replaces both.
    ''' </summary>
    Public Sub New(query As ISydadexConsulta)
        _Predicates = New MultiPredicate With {.ParentExpression = Me}
        _Columns = NewColumnCollection()
        GetValuesFromISydadexConsulta(query)
    End Sub

    Public Sub New(catalog As ICommonCatalog, sql As String)
        _Predicates = New MultiPredicate With {.ParentExpression = Me}
        _Columns = NewColumnCollection()

        ' The parser's catalog becomes the query catalog; when it gives none the query is still
        ' filled in and then the constructor throws.
        Dim oConsulta As ISydadexConsulta = catalog.ParseSingleSelect(sql)
        Me.Catalog = oConsulta.Catalog
        GetValuesFromISydadexConsulta(oConsulta)

        If Me.Catalog Is Nothing Then
            Throw New SydadexException(Language.Literals.UndefinedCatalogInQueryExceptionMessage)
        End If
    End Sub

    Private Sub GetValuesFromISydadexConsulta(consulta As ISydadexConsulta)
        Dim cols As QueryColumnCollection = NewColumnCollection()
        Dim index As Integer = 0
        For Each c As ISydadexColumn In consulta.Columns
            ' Inserting at a rising index keeps the parsed column order.
            cols.Insert(index, cols.NewColumn(c))
            index += 1
        Next
        Me.Columns = cols

        If consulta.Predicates IsNot Nothing Then
            ' Only replaced when the parsed query has predicates; otherwise the empty tree made by
            ' the constructor stays.
            _Predicates = New MultiPredicate(consulta.Predicates) With {.ParentExpression = Me}
        End If

        IsSelectAll = consulta.IsSelectAll
        IsSelectDistinct = consulta.IsSelectDistinct

        ' A top filter is created when any top setting is present, and IsEnabled copies IsTop, so
        ' a limit of 10 with IsTop false gives a disabled filter that still holds the limit.
        If consulta.IsTop OrElse consulta.TopLimit > 0 OrElse consulta.IsPercent Then
            TopFilter = New TopFilter With {
                .IsEnabled = consulta.IsTop,
                .Limit = consulta.TopLimit,
                .IsPercent = consulta.IsPercent
            }
        End If
    End Sub

    Public Sub New(c As ICommonCatalog)
        _Predicates = New MultiPredicate With {.ParentExpression = Me}
        _Columns = NewColumnCollection()
        Me.Catalog = c
        ' Predicates from this constructor are joined with AND.
        Me.Predicates.UnionType = TiposUnionFiltros.AND
    End Sub

    Public Function Clone() As Query
        ' After the clone is made, it is serialized, the catalog and ParameterDependent are
        ' assigned from this query, and the column types are refreshed against that catalog.
        Dim rtn As Query = Me.SydadexClone()
        rtn.SydadexSerialize()
        rtn.Catalog = Me.Catalog
        rtn.ParameterDependent = Me.ParameterDependent
        rtn.Columns.RefreshColumnsTypes()
        Return rtn
    End Function

    Private Function SelectClause() As String
        Dim listParts As List(Of String) = {"SELECT"}.ToList

        If Me.IsSelectAll Then listParts.Add("ALL")

        ' A missing top filter gives Nothing here, which the If treats as False. Example:
        ' IsSelectAll with an enabled top filter gives "SELECT ALL" followed by the top filter's
        ' SQL.
        If Me.TopFilter?.IsEnabled Then
            listParts.Add(Me.TopFilter.RenreVo)
        End If

        Return listParts.JoinSpace
    End Function

    Private Function ColumnsClause(columnsToInclude As IEnumerable(Of QueryColumn), includeAtomizedColumns As Boolean) As String
        Dim hasBundles As Boolean = IsBundled

        ' Aliases are calculated before rendering because the AS decision below depends on
        ' col.Alias.
        CalculateAliases(columnsToInclude)

        Dim cols As New List(Of String)
        Dim enabledColumns As IEnumerable(Of QueryColumn) = columnsToInclude.Where(Function(c) c.IsEnabled)

        Dim namesOfColumnsToBeAtomizedToAdd As New StringDictionary(Of String)
        For Each col As QueryColumn In enabledColumns
            Dim sColSql As String = col.RenreVo
            ' When bundled, every column gets an AS with its field name and then its bundle SQL,
            ' even without an alias.
            If Not col.Alias.IsNullOrEmpty Or hasBundles Then
                sColSql &= String.Format(" AS [{0}]", col.FieldName)
            End If
            If hasBundles Then sColSql &= $" {col.ActualBundle.RenreVo}"
            cols.Add(sColSql)
            ' Hyperlink and id columns are emitted right after their owning column under their own
            ' aliases.
            If col.HasHyperlinkFieldDefined Then
                cols.Add($"{col.HyperlinkRenreVo} AS [{col.HyperlinkColumnAlias}]")
            End If
            If col.HasIdDefined Then
                cols.Add($"{col.BusinessItem.IdColumn.RenreVo} AS [{col.BusinessItem.IdColumnAlias}]")
            End If

            If includeAtomizedColumns AndAlso col.AtomizedForAggregation Then
                For Each kvp As KeyValuePair(Of String, String) In col.SydadexExpression _
                .AtomizeForAggregation.Bag
                    ' Atomized parts are gathered across all columns and deduplicated by name, so
                    ' two columns that need the same part add it only once.
                    namesOfColumnsToBeAtomizedToAdd.AddIfNotExists(kvp.Key, kvp.Value)
                Next
            End If
        Next

        For Each kvp As KeyValuePair(Of String, String) In namesOfColumnsToBeAtomizedToAdd
            Dim sColSql As String = kvp.Value
            ' Each atomized part is emitted as its SQL followed by its bracketed name, after every
            ' regular column.
            sColSql &= $" {kvp.Key.Encorcheta}"
            cols.Add(sColSql)
        Next

        Return String.Join("," & vbNewLine, cols).Tabulado
    End Function

    Friend Function QualifyClause() As String
        Dim listParts As New List(Of String)

        ' The final filter only counts when it has an expression and is enabled.
        If FinalFilterExpression IsNot Nothing AndAlso FinalFilter.IsEnabled Then
            listParts.Add(FinalFilterExpression.RenreVoWithoutGuids)
        End If

        ' convertimos los indicadores en where para los casos en que aparecen filas vacías
        If HideRowsWithoutData AndAlso Not Columns.Indicadores.IsEmpty Then
            ' With indicators A and B this gives the not-null test of A OR the not-null test of B,
            ' so rows where every indicator is null are dropped.
            Dim hideRowsWithoutDataClause As String = Columns.Indicadores _
                .Select(Function(col) OperatorType.IsNotNull.ApplyPatternTo(col.FieldName.EncorchetaSiToca)) _
                .JoinOR

            ' When a final filter is already present, the OR group is put in parentheses before
            ' the parts are joined with AND.
            If Not listParts.IsEmpty Then hideRowsWithoutDataClause = hideRowsWithoutDataClause.Entreparentesis
            listParts.Add(hideRowsWithoutDataClause)
        End If

        Return listParts.JoinANDLines.NullIfEmpty
    End Function

    ''' <summary>
    ''' Devuelve el string de consulta, ya traducido
    ''' </summary>
    Public Function RenreVoSinGuids(additionalFilters As IEnumerable(Of PredicateBase)) As String
        ' Disabled filters and filters that no enabled column can satisfy are dropped; the rest
        ' are joined with AND into one extra WHERE part.
        Dim predsWithEnabledFilters = additionalFilters.EmptyIfNull _
        .Where(Function(predicate As PredicateBase)
                   Return predicate.IsEnabled AndAlso EsCompatibleCon(predicate)
               End Function)

        Dim filtroAdicional As String = ConcatFilters(TiposUnionFiltros.AND, predsWithEnabledFilters)

        Return (RenreVoSinGuids(filtroAdicional.NullIfEmpty))
    End Function

    Public Function RenreVoSinGuids(Optional filtroAdicional As String = Nothing) As String
        ' A query without columns renders as Nothing, not as an empty SELECT.
        If Columns.Count = 0 Then
            Return Nothing
        End If

        Dim sbSQL As New StringBuilder
        sbSQL.AppendLine(SelectClause)

        Dim columnsToInclude As IEnumerable(Of QueryColumn) = OverrideColumnsOnSelectClause()
        ' Atomized aggregation columns are left out when the entry assembly's product is QuanoRex.
        Dim includeAtomizedColumns As Boolean = EntryAssembly.Product <> SydadexProducts.QuanoRex
        sbSQL.AppendLine(ColumnsClause(columnsToInclude, includeAtomizedColumns))

        'este if es necesario hacerlo porque si no se pasa ningún catálogo en el método
        'ParseSingleSelect, entonces el parser de sql crea un catálogo propio para componer la consulta
        'entonces, el catálogo propio se convierte en el catálogo de la consulta
        'por esto cuando se está convirtiendo de renrevo a consultas, no se tiene que especificar el catálogo
        If Catalog Is Nothing Then
            sbSQL.AppendLine("FROM DATABASE")
        Else
            sbSQL.AppendLine($"FROM DATABASE [{Catalog.Name}]")
        End If

        ' si se han pasado filtros adicionales o filtros en general
        ' montamos la cláusula de where
        Dim listWhere As New List(Of String)
        ' TienePredicados returns -1 or 0, and the AndAlso treats -1 as True.
        If Predicates IsNot Nothing AndAlso Me.TienePredicados() Then
            Dim filtros As String = Predicates.RenreVoThatAppliesTo(Me)
            If Not filtros.IsNullOrEmpty Then
                listWhere.Add(filtros)
            End If
        End If
        ' The extra filter is ANDed after the query's own predicates; with neither present no
        ' WHERE is written.
        If Not String.IsNullOrEmpty(filtroAdicional) Then listWhere.Add(filtroAdicional)
        If listWhere.Count Then
            sbSQL.AppendLine("WHERE")
            sbSQL.AppendLine(listWhere.JoinANDLines.Tabulado)
        End If

        'los qualify van despues del where
        Dim qualify As String = QualifyClause()
        If Not qualify.IsNullOrEmpty Then
            sbSQL.AppendLine("QUALIFY")
            sbSQL.AppendLine(qualify.Tabulado)
        End If

        ' Only columns with a positive OrderByPosition are sorted, in ascending position, so
        ' positions 2 and 1 put the second column first.
        Dim columnasOrdenadas = (From col In Columns
                                 Where col.OrderByPosition > 0
                                 Order By col.OrderByPosition
                                 ).ToList
        If columnasOrdenadas.Count > 0 Then
            sbSQL.AppendLine("ORDER BY")
            sbSQL.AppendLine(String.Join(", ", columnasOrdenadas.Select(Function(col) col.OrderBy)))
        End If

        Return sbSQL.ToString()
    End Function

    ''' <summary>
    ''' Devuelve la lista de columnas que se van a meter en la cláusula SELECT de la query
    ''' </summary>
    Protected Overridable Function OverrideColumnsOnSelectClause() As IEnumerable(Of QueryColumn)
        Return Columns
    End Function

    Public Overridable Function NewColumn() As QueryColumn
        Return New QueryColumn(Me, String.Empty)
    End Function


    Public Function TienePredicados() As Integer
        ' CInt of a Boolean gives -1 for True and 0 for False.
        Return CInt(Me.Predicates.Predicados.Count > 0)
    End Function

    Public Overridable Function RenreVo() As String Implements Sql.IExpression.RenreVo
        ' Needs a catalog; the guid-free text is rendered first and the catalog then adds the
        ' guids.
        Return Catalog.AddGuids(RenreVoSinGuids)
    End Function

    Public Function EstaOrdenada() As Boolean
        Dim columnasOrdenadas = (From col In Columns Where col.OrderByPosition > 0).ToList
        Return (columnasOrdenadas.Count > 0)
    End Function

    Public Event RequestUpdateEvent As EventHandler _
    Implements IActualizador.RequestUpdateEvent

    ''' <summary>
    ''' Events from the predicates and columns are passed on with their original sender, but none
    ''' are raised while a BeginUpdate is in progress.
    ''' </summary>
    Private Sub RaiseRequestUpdate(sender As Object, e As EventArgs) Handles _Predicates.RequestUpdateEvent, _Columns.RequestUpdateEvent
        If _IsBeingUpdated Then Return
        RaiseEvent RequestUpdateEvent(sender, e)
    End Sub

    Private Sub RaiseRequestUpdate()
        Me.RaiseRequestUpdate(Me, EventArgs.Empty)
    End Sub

    Private _IsBeingUpdated As Boolean = False

    Private Sub BeginUpdate()
        _IsBeingUpdated = True
    End Sub

    ''' <summary>
    ''' One RequestUpdate is raised after the batch, whatever changed in between.
    ''' </summary>
    Private Sub EndUpdate()
        _IsBeingUpdated = False
        RaiseRequestUpdate()
    End Sub

    Private Sub OnColumnBundleChanged(sender As Object, e As EventArgs) Handles _Columns.BundleChangedEvent
        ' Bundle changes only matter to the SQL when the query is bundled.
        If (IsBundled) Then RaiseRequestUpdate()
    End Sub

    Public Event FinalFilterChanged As EventHandler

    Private Sub OnFinalFilterChanged()
        If _UpdatingFinalFilter Then Return
        RaiseEvent FinalFilterChanged(Me, EventArgs.Empty)
        RaiseRequestUpdate(Me, EventArgs.Empty)
    End Sub

    Public Function EsCompatibleCon(p As PredicateBase) As Boolean
        Dim expr As IExpression = p
        ' Nothing counts as compatible.
        If expr Is Nothing Then Return True

        If TypeOf p Is MultiPredicateBase Then
            Dim mpb As MultiPredicateBase = CType(p, MultiPredicateBase)
            ' A multi-predicate is compatible only when it has at least one sub-predicate and each
            ' one is compatible, checked recursively.
            Return mpb.SubPredicates.ToList _
            .TrueForAll(Function(pred As IQueryPredicateBase) Me.EsCompatibleCon(pred)) _
            AndAlso mpb.SubPredicates.Count > 0
        End If

        ' A single predicate is compatible when at least one enabled column accepts it.
        For Each col As QueryColumn In Columns
            If col.IsEnabled AndAlso col.EsCompatibleCon(expr) Then Return True
        Next
        Return False
    End Function

    Public Sub ClearColumns()
        Columns.Clear()
    End Sub

    Public Sub ClearPredicates()
        Predicates.Predicados.Clear()
    End Sub

    Public Function GetColumnByAlias(columnName As String) As QueryColumn
        ' Matches on FieldName, not Alias, and returns Nothing when no column matches.
        Return Columns.Where(Function(c) c.FieldName.EsEquivalente(columnName)).FirstOrDefault
    End Function

    Public ReadOnly Property IsTranspilable As Boolean
        Get
            ' Renders the whole query again on every read.
            Return Me.RenreVoSinGuids.IsTranspilable(Catalog)
        End Get
    End Property

    Public Sub DisableColumnsWithErrors()
        Dim colWithError As IQueryColumn = ColumnWithError

        If colWithError Is Nothing Then Return

        ' The enabled columns are saved first so they can be restored if disabling does not help.
        Dim oEnabledColums As IEnumerable(Of IQueryColumn) = CType(Columns, IEnumerable(Of IQueryColumn)) _
            .Where(Function(c) c.IsEnabled) _
            .ToList

        ' mientras que haya columnas con errores
        ' las desactivamos
        While colWithError IsNot Nothing
            colWithError.IsEnabled = False
            ' Each pass renders the SQL again and asks for the next failing column; the loop ends
            ' because each pass disables one enabled column and ColumnWithError only returns
            ' enabled ones.
            colWithError = ColumnWithError
        End While

        ' si la consulta no es traducible activamos todas las que había activadas
        ' de este modo en el caso de que haya varias que dan error, el nuevo error
        ' dará lugar a que se desactiven todas las columnas menos la que da error activa
        If Not IsTranspilable Then
            oEnabledColums.ForEach(
                Sub(c)
                    c.IsEnabled = True
                End Sub)
        End If
    End Sub

    Private ReadOnly Property ColumnWithError As IQueryColumn
        Get
            ' With no catalog no error is looked for.
            If Catalog Is Nothing Then Return Nothing

            Dim consultaSql As String = Me.RenreVoSinGuids
            Dim colWithError As String = consultaSql.ColumnNameWithError(Catalog)

            If (colWithError.IsNullOrEmpty) Then Return Nothing

            ' The reported name is matched exactly against the enabled columns' Alias; an
            ' unmatched name gives Nothing and stops the caller's loop.
            Return (From c In Me.Columns
                    Where c.IsEnabled And c.Alias = colWithError).FirstOrDefault
        End Get
    End Property

#Region "Bundles"

    Private _IsBundled As Boolean
    Public Property IsBundled As Boolean Implements IQuery.IsBundled
        Get
            Return _IsBundled
        End Get

        Set(value As Boolean)
            ' Visibility and the update request only change when the value actually changes.
            If value <> _IsBundled Then
                _IsBundled = value
                RefreshBundleColumnsVisibility()
                RaiseRequestUpdate()
            End If
        End Set
    End Property

    Public Function HasBundledColumns() As Boolean
        Return BundledColumns.IsNotNullOrEmpty
    End Function

    Public Function BundledColumns() As IEnumerable(Of QueryColumn)
        Dim _theQuery As QueryColumnCollection = Me.Columns

        ' Returns Nothing instead of an empty sequence when there is no column collection.
        If _theQuery Is Nothing Then Return Nothing

        Return (From c As QueryColumn In CType(_theQuery, IEnumerable(Of QueryColumn)).EmptyIfNull Where c.Bundle IsNot Nothing)
    End Function

    Private Sub RefreshBundleColumnsVisibility()
        For Each c As QueryColumn In BundledColumns()
            ' When bundled, columns whose bundle type is VisibleTechnicalColumn are hidden and the
            ' other bundled columns are shown; when not bundled, every bundled column is shown.
            c.Visible = If(IsBundled, c.Bundle?.BundleType <> BundleType.VisibleTechnicalColumn, True)
        Next
    End Sub

#End Region

    Public Sub ApplyDrillDownItem(options As DrillItemApplyOptions)
        ' BeginUpdate holds back RequestUpdate while columns and predicates are replaced, so
        ' EndUpdate raises only one; if anything here throws, EndUpdate is skipped and the flag
        ' stays set.
        BeginUpdate()

        Dim mode = options.DrillMode

        ' Drilling up restores the parent item's columns; any other mode uses the drill item's
        ' columns.
        Columns.ReplaceColumns(If(mode = DrillMode.DrillUp, options.ParentItem, options.DrillItem))

        If mode = DrillMode.DrillUp Then
            ' ToList takes a snapshot first, so deleting predicates does not change the sequence
            ' being enumerated; only predicates tagged with this drill item's guid are removed.
            Predicates.Predicados _
            .Where(Function(p) p.DrillItemGuid = options.DrillItem.Guid) _
            .ToList _
            .ForEach(Sub(p) p.Delete())
        ElseIf options.DrillItem.Type = DrillItemTypes.Dimensions Then
            Dim l As IEnumerable(Of PredicateBase) = options.OwnPredicates _
                                                     .SydadexClone()
            ' Cloned predicates are tagged with the drill item's guid so a later drill up can find
            ' and delete them.
            l.ForEach(Sub(p) p.DrillItemGuid = options.DrillItem.Guid)
            ' Drill across replaces the existing predicates; other downward modes add to them.
            If (mode = DrillMode.DrillAcross) Then
                Predicates.Predicados.ReplacePredicates(l)
            Else
                Predicates.Predicados.AddRange(l)
            End If
        End If

        EndUpdate()
    End Sub

End Class
