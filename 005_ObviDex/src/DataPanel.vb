' Holds one report panel's query, its display settings, its current result table and its row
' selection, and derives from them the panel's state and its warning texts. A change to the query,
' to a selection or an explicit re-run goes through CallParentExecute or CallParentForceExecute to
' the parent report, and a run happens in ExcuteAsync. ExcuteAsync builds the RenreVo text from
' the panel query plus filters gathered from the report, from other panels' predicates and from
' earlier selections, executes it through the catalog and stores the result in DataTable. Estado
' compares the last LogQuery with the current RenreVo to decide whether the shown data is current.
' Selections on panels of the same sheet feed each other's filters according to the sheet's
' propagation mode and the selection timestamps. A nested read-only wrapper and its interface
' expose the same values for debugging.
Imports ObviDex.SydadexQuery
Imports ValmeZo
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql

''' <summary>
''' Clase encargada de controlar tanto el visionado como las propiedades de determinado gráfico o tabla
''' en el informe.
''' </summary>
''' <remarks>Se puede ver con mas detalle la relación con el resto de objetos en la wiki</remarks>
Public Class DataPanel
	Implements IPanel, Common.IRenreVoStringQuery

	''' <summary>
	''' Identifier of the panel. RefreshGuid assigns it at construction, and CopyPanelProperties
	''' skips it, so a panel keeps its own identifier when presentation settings are copied from
	''' another panel.
	''' </summary>
	Public Property Guid As String

	''' <summary>
	''' Replaces Guid with a new value from Maths.CreateGuid with argument 8. The parameterless
	''' constructor calls it, so a panel built with the Sheet constructor also gets its Guid before
	''' its sheet is set.
	''' </summary>
	Friend Sub RefreshGuid()
		Guid = Maths.CreateGuid(8)
	End Sub

	''' <summary>
	''' Attaches a panel that was created without a sheet. It refreshes the query's catalog data
	''' only when a query already exists, and only then marks the panel initialized; that flag is
	''' what lets CallParentExecute, CallParentForceExecute, the DataTable setter and
	''' CambiarOrdenSiDebe start acting. The catalog argument is not read here; Catalogo resolves
	''' the catalog through the dashboard instead.
	''' </summary>
	Friend Sub Initialize(sheet As Sheet, catalog As ICommonCatalog)
		Me.Sheet = sheet
		If Consulta IsNot Nothing Then
			UpdateCatalog()
		End If
		_IsInitialized = True
	End Sub

	''' <summary>
	''' Resolves the catalog through Sheet and Dashboard on every call, so the panel must be
	''' attached to a sheet that has a dashboard.
	''' </summary>
	Public Function Catalogo() As ICommonCatalog
		Return Dashboard.Catalogo
	End Function

	''' <summary>
	''' Does nothing when no query is assigned.
	''' </summary>
	Public Sub UpdateCatalog()
		Consulta?.UpdateCatalog()
	End Sub

	''' <summary>
	''' Raised from inside the Estado getter whenever a read finds a state different from the last
	''' one seen, so simply reading Estado can fire it.
	''' </summary>
	Public Event EstadoCambiado(sender As Object, e As EventArgs)

	''' <summary>
	''' Last state returned by Estado. It is kept only to detect changes for EstadoCambiado and
	''' plays no part in computing the state.
	''' </summary>
	Private _Estado As PanelState

	''' <summary>
	''' Set by Initialize, by the Sheet constructor and by Duplicar. While it is False, requests to
	''' the parent report are skipped and sort reordering on an axis swap is not applied.
	''' </summary>
	Private _IsInitialized As Boolean

	''' <summary>
	''' Recomputes the state on every read from the query and from UltimoLog. A query without
	''' columns gives Undefined. While the column collection is being modified it returns Pending at
	''' once, without updating _Estado or raising the event. Otherwise the last log counts only if
	''' it has not expired and the catalog finds its RenreVo equivalent to the current one; it then
	''' gives Executing, Updated or UpdatedWithErrors. A missing or non-matching log gives
	''' PendingSelection when a panel this one depends on still needs a selection, and Pending
	''' otherwise.
	''' </summary>
	Public ReadOnly Property Estado As PanelState
		Get
			Dim LogUltimo As LogQuery = UltimoLog
			Dim estadoNuevo As PanelState
			If ConsultaBienDefinida Then

				If Consulta.Columns.IsCollectionBeingModified Then
					Return PanelState.Pending
				ElseIf LogUltimo IsNot Nothing AndAlso Not LogUltimo.Expired AndAlso CType(Catalogo(), ICatalog).AreEquivalent(RenreVo(), LogUltimo.RenreVo) Then
					If LogUltimo.Ejecutando Then
						estadoNuevo = PanelState.Executing
					ElseIf LogUltimo.Exception Is Nothing Then
						estadoNuevo = PanelState.Updated
					Else
						estadoNuevo = PanelState.UpdatedWithErrors
					End If
				Else
					If IsPendingForPreviousSelection() Then
						estadoNuevo = PanelState.PendingSelection
					Else
						estadoNuevo = PanelState.Pending
					End If
				End If
			Else
				estadoNuevo = PanelState.Undefined
			End If

			' Only a real change is reported, so repeated reads with the same outcome raise no
			' event.
			If _Estado <> estadoNuevo Then
				_Estado = estadoNuevo
				RaiseEvent EstadoCambiado(Me, EventArgs.Empty)
			End If

			Return _Estado
		End Get
	End Property

	''' <summary>
	''' Only exceptions that are not SydadexException count as errors; a SydadexException message is
	''' returned by TextoAdvertencia instead. The result is Nothing when there is no log or no
	''' exception.
	''' </summary>
	Public ReadOnly Property TextoError As String
		Get
			If UltimoLog IsNot Nothing AndAlso UltimoLog.Exception IsNot Nothing AndAlso Not TypeOf (UltimoLog.Exception) Is SydadexException Then
				Return UltimoLog.Exception.Message
			End If
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Returns the first warning that applies, checked in a fixed order: a SydadexException from
	''' the last run, then the table rules, then non-numeric indicators, then the chart, gauge, map,
	''' date selector and scheduler rules. The non-numeric check comes before the chart branch, so
	''' it applies to every type that is not a table, gauges and maps included. A type that matches
	''' no branch gives Nothing. Every branch after the first reads Consulta.Columns, so a query
	''' must be assigned.
	''' </summary>
	Public ReadOnly Property TextoAdvertencia As String
		Get
			If UltimoLog IsNot Nothing AndAlso TypeOf UltimoLog.Exception Is SydadexException Then
				Return UltimoLog.Exception.Message
			ElseIf Type.EsTabla Then
				Return TablesVerifications(Consulta.Columns, Type)
			ElseIf Consulta.Columns.IndicadoresNoNumericos(DataTable).Count > 0 Then
				Return ThisViewCannotBeRepresentedBecauseIndicatorReturnsNonNumericalData
			ElseIf Type.EsGrafico Then
				Return ComprobacionesGraficos(Consulta.Columns, DataTableActivo, Type)
			ElseIf Type.EsVelocimetro Then
				Return TextoErrorVelocimetro()
			ElseIf Type.EsMapa Then
				Return ComprobacionesMapas(Consulta.Columns, DataTableActivo, Type)
			ElseIf Type = PanelType.DateSelector Then
				Return TextoErrorRange()
			ElseIf Type = PanelType.Scheduler Then
				Return ComprobacionesDeSchedule(Consulta.Columns)
			End If

			Return Nothing
		End Get
	End Property


#Region "Mensaje de error"


	''' <summary>
	''' Hay que explicar que no se van a poder mostrar gráficos con una dimensión de más de mil datos
	''' </summary>
	Public Shared Function ComprobacionesGraficos(columnas As SydadexQueryColumnCollection, dt As DataTable, pType As Common.PanelType) As String

		' Checks run in priority order and the first failure wins. The row-count limits are
		' applied only when no structural rule failed. Only the useful indicators and dimensions
		' are counted.
		Dim indicadores = columnas.IndicadoresUtiles()
		Dim dimensiones = columnas.DimensionesUtiles()

		' A funnel skips the general chart rules. It accepts zero or one dimension but needs at
		' least one indicator, so 0 dimensions with 2 indicators passes, while 2 dimensions fails.
		If pType = Common.PanelType.Funnel Then
			If dimensiones.Count > 1 Then
				Return TheFunnelChartOnlySupportsOneDimensionAsMaximum
			ElseIf indicadores.Count = 0 Then
				Return ThereIsNotEnoughDataToRepresentAChart
			End If
		ElseIf dimensiones.Count = 0 Or indicadores.Count = 0 Then
			Return ThereIsNotEnoughDataToRepresentAChart
		ElseIf pType.EsDeStock AndAlso (Not {3, 4}.Contains(indicadores.Count) Or Not dimensiones.Count = 1) Then
			Return StockChartsNeedOneDimensionAndThreeOrFourIndicators
		ElseIf dimensiones.Count > 2 OrElse
				(indicadores.Count > 1 AndAlso dimensiones.Count > 1) Then
			' Reached for more than two dimensions, or for more than one indicator together with
			' more than one dimension. So 2 dimensions with 1 indicator passes, 2 dimensions with
			' 2 indicators stops here, and 1 dimension with 5 indicators passes.
			Return ThereAreTooManyArgumentsToRepresentTheChart
		ElseIf pType.EsDeDispersion Then
			' Scatter charts take two or three indicators. Several indicators only get this far
			' when there is a single dimension, because the previous branch rejects the other
			' combinations.
			If indicadores.Count < 2 Then
				Return ScatterChartsNeedAtLeastTwoIndicatorsInOrderToShowTheXAxisAndYAxis
			ElseIf indicadores.Count > 3 Then
				Return ScatterChartsAtMostAllowThreeIndicatorsInOrderToShowTheXAxysYAxisAndThickness
			End If
		End If

		' Bar and pie supertypes allow at most 1000 rows of the passed table. A table with 1001
		' rows returns this message, even though the general limit below is 10000.
		If pType.SuperType = PanelSuperType.Bar OrElse pType.SuperType = PanelSuperType.Pie Then
			If dt.Rows.Count > 1000 Then
				Return CannotRepresentBarOrPieChartsWithMoreThanThousandRecords
			End If
		End If

		' Applies to every chart type, funnels included, once all the structural checks have
		' passed.
		If dt.Rows.Count > 10000 Then
			Return CannotRepresentAnyKindOfChartWithMoreThanTenThousandRecords
		End If

		Return Nothing
	End Function

	''' <summary>
	''' The row check is made only once the panel is Updated, so no gauge warning appears before a
	''' run or while it executes. With data, the gauge needs at least one indicator and exactly one
	''' row: 1 indicator with 3 rows gives the message. Reading Estado here can raise
	''' EstadoCambiado.
	''' </summary>
	Private Function TextoErrorVelocimetro() As String
		If Estado = PanelState.Updated AndAlso Not (NumIndicadores >= 1 AndAlso DataTable.Rows.Count = 1) Then
			Return TheGaugeCanOnlyBeRepresentedWhenThereIsOnlyOneValue
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Only pivot tables are validated; any other type returns Nothing. Unlike the chart and map
	''' checks, this counts all dimensions and indicators, not only the useful ones. For example, 2
	''' dimensions with 2 indicators fails, while 1 dimension with 3 indicators passes.
	''' </summary>
	Public Shared Function TablesVerifications(columnas As SydadexQueryColumnCollection, pType As Common.PanelType) As String
		Dim dimensiones = columnas.Dimensiones
		If pType = Common.PanelType.PivotTable Then
			If dimensiones.Count > 2 Then
				Return ThePivotTableAsMaximumAllowsTwoDimensions
			ElseIf dimensiones.Count = 2 AndAlso columnas.Indicadores.Count > 1 Then
				Return ThePivotTableOnlyAllowsOneIndicatorWheItIsShownWithTwoDimensions
			ElseIf columnas.Indicadores.Count = 0 Then
				Return ThePivotTableNeedsAnIndicator
			End If
		End If

		Return Nothing
	End Function


	Public Shared Function ComprobacionesMapas(columnas As SydadexQueryColumnCollection, dt As DataTable, pType As Common.PanelType) As String

		' Counts the useful indicators and all useful dimensions, and keeps the geographic
		' dimensions as a separate list. The first geographic dimension is the one later checked
		' for catalog metadata and coordinates.
		Dim indicadores = columnas.IndicadoresUtiles()
		Dim dimensionesGeograficas = columnas.DimensionesGeograficas()
		Dim dimensionesTodas = columnas.DimensionesUtiles()

		' Two gates come first. A pie map accepts at most two dimensions of any kind, and every
		' map except TreeMap needs at least one geographic dimension. The per-type rules run only
		' after both gates pass.
		If pType = Common.PanelType.MapCircular AndAlso dimensionesTodas.Count > 2 Then
			Return ThisMapAtMostAcceptsTwoDimensions
		ElseIf pType <> Common.PanelType.TreeMap AndAlso dimensionesGeograficas.Count = 0 Then
			Return MapsRequireOneGeographicDimension

		Else
			' On a pie map, two dimensions limit the map to one indicator. The business item of
			' the first geographic dimension must then define a latitude field and a longitude
			' field, checked in that order.
			If pType = Common.PanelType.MapCircular Then
				If indicadores.Count = 0 Then
					Return PieChartsMapsNeedAtLeastOneIndicator
				ElseIf indicadores.Count > 1 AndAlso dimensionesTodas.Count = 2 Then
					Return WhenTwoDimensionsPieChartMapsOnlySupportsOneIndicator
				End If

				If dimensionesGeograficas.First.SydadexExpression.BusinessItem.GeographyLatitudeField Is Nothing Then
					Return String.Format(TheLatitudeFieldHasForParameterHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.First.Alias)
				ElseIf dimensionesGeograficas.First.SydadexExpression.BusinessItem.GeographyLongitudeField Is Nothing Then
					Return String.Format(TheLengthFieldForPArameterHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.First.Alias)
				End If
			ElseIf pType = Common.PanelType.MapColorized Then
				' A colorized map needs exactly one geographic dimension and exactly one
				' indicator. That dimension also needs a map path, a map attribute and a
				' business-item id field linked to the map attribute. These are checked in turn,
				' so only the first missing one is reported.
				If dimensionesGeograficas.Count <> 1 Or indicadores.Count <> 1 Then
					Return ThisChartCanOnlyBeConstructedFromAGrographicalDimensionAndAnIndicator
				ElseIf dimensionesGeograficas.Single.RutaDeMapa.IsNullOrEmpty Then
					Return String.Format(TheMapPathForTheDimensionParameterHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.Single.Alias)
				ElseIf dimensionesGeograficas.Single.AttributoDeMapa.IsNullOrEmpty Then
					Return String.Format(TheAttributeToLinkParameterWithTheMapHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.Single.Alias)
				ElseIf dimensionesGeograficas.Single.SydadexExpression.BusinessItem.GeographyIdFieldLinkToMapAttribute Is Nothing Then
					Return String.Format(TheIdFieldToLinkParameterWithMapHasNotBeenSpecifiedInTheCatalog, dimensionesGeograficas.Single.Alias)
				End If
			ElseIf pType = Common.PanelType.TreeMap Then
				' TreeMap needs exactly one useful indicator and at least one useful dimension,
				' which may be geographic or not.
				If dimensionesTodas.Count = 0 Then
					Return ThisChartRequiresAtLeastOneDimension
				ElseIf indicadores.Count = 0 Then
					Return ThisChartRequiresAnIndicator
				ElseIf indicadores.Count > 1 Then
					Return ThisChartOnlyAllowsOneIndicator
				End If
			End If

			' The coordinate check comes after the per-type rules, so a pie map without a latitude
			' field reports that before any coordinate problem. TreeMap is exempt because it may
			' have no geographic dimension.
			If pType <> Common.PanelType.TreeMap AndAlso dimensionesGeograficas.First.ListadoDeCoordenadas Is Nothing Then
				Return String.Format(ItWasNotPossibleToObtainTheCoordinatesListForTheDimensionParameterBetweenQuotes, dimensionesGeograficas.First.Alias)
			End If

			' A map of any kind that passes every other rule is limited to 2000 rows of the passed
			' table.
			If dt.Rows.Count > 2000 Then
				Return CannotBeRepresentedMapsWithMoreThanTwoThousandRecords
			End If
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Checks a date selector and counts all dimensions and indicators. The shape test needs
	''' exactly one dimension and one indicator. Once the panel is Updated, the result column named
	''' by that dimension's internal alias must also have DateTime as its data type.
	''' </summary>
	Private Function TextoErrorRange()
		Dim indicadores = Consulta.Columns.Indicadores
		Dim dimensiones = Consulta.Columns.Dimensiones

		If dimensiones.Count <> 1 Or indicadores.Count <> 1 Then
			Return TheDatePickerCanOnlyBeRepresentedWithADateDimensionAndAnIndicator
		ElseIf Estado = PanelState.Updated AndAlso DataTable.Columns(dimensiones.Single.AliasInterno).DataType IsNot GetType(DateTime) Then
			Return String.Format(TheDataOfTheDimensionParameterAreNotDates, dimensiones.Single.Alias)
		End If

		Return Nothing
	End Function

	''' <summary>
	''' A scheduler needs at least one DateTime dimension plus some other column. It is rejected
	''' when it has a single column, or exactly two columns that are both DateTime dimensions. So a
	''' start date and an end date alone fail, while two dates plus a text dimension pass, and so
	''' does one date with one other column.
	''' </summary>
	Public Shared Function ComprobacionesDeSchedule(columnas As SydadexQueryColumnCollection) As String
		Dim columnasDinamicas As List(Of QueryColumn) = columnas.DimensionsOfType(Of DateTime).ToList
		If Not columnasDinamicas.Any Then
			Return TheCalendarNeedsADateDimension
		ElseIf (columnas.Count = 1) OrElse (columnasDinamicas.Count = 2 AndAlso columnas.Count = 2) Then
			Return TheCalendarRequiresAnyDataToShowInAdditionToTheDate
		End If

		Return Nothing
	End Function


	''' <summary>
	''' Evaluates both texts, so it can run the whole warning sequence, including reads of Estado
	''' for gauges and date selectors.
	''' </summary>
	Public Function TieneErrorOAdvertencia() As Boolean
		Return Not String.IsNullOrEmpty(TextoError) OrElse Not String.IsNullOrEmpty(TextoAdvertencia)
	End Function


#End Region

	''' <summary>
	''' The query counts as well defined as soon as its column collection is not empty; otherwise
	''' Estado returns Undefined.
	''' </summary>
	Public ReadOnly Property ConsultaBienDefinida As Boolean
		Get
			Return Consulta IsNot Nothing AndAlso Consulta.Columns.Count > 0
		End Get
	End Property

	''' <summary>
	''' Assigned by Initialize, by the Sheet constructor, by Duplicar and by CopyPanelProperties.
	''' Dashboard and ParentReport are read through it and are Nothing while it is unset.
	''' </summary>
	Public Property Sheet As Sheet

	''' <summary>
	''' Interface view of Sheet; a read returns the typed Sheet.
	''' </summary>
	Private Property CommonSheet As ICommonSheet Implements ICommonPanel.Sheet
		Get
			Return Sheet
		End Get
		Set(value As ICommonSheet)
		End Set
	End Property

	Public ReadOnly Property Dashboard As Dashboard
		Get
			Return Sheet?.Dashboard
		End Get
	End Property

	''' <summary>
	''' Panels of the same report, on any sheet, are reached through this report.
	''' PanelsThatSelectionAffectMe and PanelesHermanos iterate its Panels collection.
	''' </summary>
	Public ReadOnly Property ParentReport As Report
		Get
			Return Sheet?.Report
		End Get
	End Property

	Public ReadOnly Property IsInitialized As Boolean
		Get
			Return _IsInitialized
		End Get
	End Property


	''' <summary>
	''' Builds a panel with a fresh Guid. Until a result arrives, DataTable returns the shared
	''' EmptyDataTable, so the data-set assignment and the row-state filter here act on that shared
	''' instance. The filter combines Added, Deleted, ModifiedCurrent and Unchanged, so the default
	''' view also lists rows marked as deleted.
	''' </summary>
	Public Sub New()
		RefreshGuid()
		DataTable.AssignDataSet()
		DataTable.DefaultView.RowStateFilter = DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Unchanged
	End Sub

	''' <summary>
	''' Used when the sheet is known at creation. Unlike the parameterless constructor followed by
	''' Initialize, it marks the panel initialized without refreshing any query catalog, because no
	''' query is assigned yet.
	''' </summary>
	Public Sub New(sheet As Sheet)
		MyClass.New()
		Me.Sheet = sheet
		_IsInitialized = True
	End Sub

	Public Property FontProperties As Common.IFontProperties

	''' <summary>
	''' When this is True and the panel has no selection, every panel that lists this one among its
	''' PanelsThatSelectionAffectMe stays in PendingSelection, and ExcuteAsync does nothing for
	''' those panels.
	''' </summary>
	Public Property IsSelectionRequired As Boolean


#Region "General"

	Dim _BloquearConsulta As Boolean

	''' <summary>
	''' Only stored here; AllowChangesOnQuery combines it with the dashboard's read-only flag.
	''' </summary>
	Public Property LockQuery As Boolean Implements IPanel.LockQuery
		Get
			Return _BloquearConsulta
		End Get
		Set(ByVal value As Boolean)
			_BloquearConsulta = value
		End Set
	End Property

	''' <summary>
	''' Esta propiedad indica si se puede modificar la consulta de forma interactiva. Sólo estará así
	''' cuando el dashboard no esté bloqueado y la consulta no esté definida como bloqueada
	''' </summary>
	''' <remarks>La modificación de esta propiedad se hace ciñéndose al estado del dashboard</remarks>
	Public ReadOnly Property AllowChangesOnQuery As Boolean
		Get
			' Without a dashboard, only the lock counts. With one, a read-only dashboard blocks
			' changes even when the query is not locked.
			If Me.Dashboard IsNot Nothing Then
				Return Not Me.Dashboard.IsReadOnly AndAlso Not Me.LockQuery
			Else
				Return Not Me.LockQuery
			End If
		End Get
	End Property

	''' <summary>
	''' Indica si aplicar filtros de elementos del panel seleccionados a través de los controles dinámicos
	''' de tabla dinámica para visualizar los datos
	''' </summary>
	Public Property AllowPropagateFilters As Boolean = True

	Private _PermitirMoverColumnas As Boolean = True
	Public Property AllowMoveColumns As Boolean Implements IPanel.AllowMoveColumns
		Get
			Return _PermitirMoverColumnas
		End Get
		Set(ByVal value As Boolean)
			_PermitirMoverColumnas = value
		End Set
	End Property

#End Region


#Region "Table"

	''' <remarks>Sólo se utiliza cuando hay un sólo Indicador</remarks>
	Private _TablaFormato As String

	''' <summary>
	''' GridFormat and most presentation properties below are plain stored values.
	''' CopyPanelProperties copies them by reflection, so any new public property that can be both
	''' read and written is copied too, unless its name is added to that method's exclusion list.
	''' </summary>
	Public Property GridFormat As String Implements IPanel.GridFormat
		Get
			Return Me._TablaFormato
		End Get
		Set(ByVal value As String)
			Me._TablaFormato = value
		End Set
	End Property

	''' <summary>
	''' Formato utilizado para presentar el control dinámico asociado al panel para filtrar los datos presentados
	''' en la tabla.
	''' </summary>
	Private _TablaDinamicaFormato As String

	Public Property DynamicGridFormat As String Implements IPanel.DynamicGridFormat
		Get
			Return Me._TablaDinamicaFormato
		End Get
		Set(ByVal value As String)
			Me._TablaDinamicaFormato = value
		End Set
	End Property

	''' <summary>
	''' Nombre descriptivo para el panel
	''' </summary>
	Private _Nombre As String

	Public Property Name As String
		Get
			Return Me._Nombre
		End Get
		Set(ByVal value As String)
			Me._Nombre = value
		End Set
	End Property

	''' <summary>
	''' Este será el tipo principal para visualizar el botón que dispondrá para cambiar
	''' la visualización a la que se esté viendo. También sirve para filtrar.
	''' </summary>
	Dim _TipoPanel As PanelType = Common.PanelType.Table

	''' <summary>
	''' Switching to Scheduler creates SchedulerProperties if none exist. Switching away keeps them,
	''' so returning to Scheduler reuses the earlier settings.
	''' </summary>
	Public Property Type As PanelType Implements IPanel.Type
		Get
			Return _TipoPanel
		End Get
		Set(ByVal value As PanelType)
			If value = PanelType.Scheduler AndAlso SchedulerProperties Is Nothing Then
				SchedulerProperties = New SchedulerProperties()
			End If
			_TipoPanel = value
		End Set
	End Property


	''' <summary>
	''' Indica si al pulsar sobre la columna en el panel se ordena en dicho panel los datos.
	''' </summary>
	Dim _TablaPermitirOrdenar As Boolean = True

	Public Property AllowSorting As Boolean Implements IPanel.AllowSorting
		Get
			Return _TablaPermitirOrdenar
		End Get
		Set(ByVal value As Boolean)
			_TablaPermitirOrdenar = value
		End Set
	End Property

	''' <summary>
	''' Indica si utilizar o no el botón que se despliega cuando sobre una cabecera de columna
	''' </summary>
	Dim _TablaPermitirFiltrarResultado As Boolean = True

	Public Property AllowFilterResult As Boolean Implements IPanel.AllowFilterResult
		Get
			Return _TablaPermitirFiltrarResultado
		End Get
		Set(ByVal value As Boolean)
			_TablaPermitirFiltrarResultado = value
		End Set
	End Property

	''' <summary>
	''' Indica si agrupar las celdas con el mismo valor
	''' </summary>
	Dim _TablaCombinarCeldas As Boolean

	Public Property TableCellMerge As Boolean Implements IPanel.TableCellMerge
		Get
			Return _TablaCombinarCeldas
		End Get
		Set(ByVal value As Boolean)
			_TablaCombinarCeldas = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar las líneas de separación verticales
	''' </summary>
	Dim _TablaMostrarLineasVerticales As Boolean = True

	Public Property ShowVerticalLines As Boolean Implements IPanel.ShowVerticalLines
		Get
			Return _TablaMostrarLineasVerticales
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarLineasVerticales = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar las líneas de separación horizontales
	''' </summary>
	Dim _TablaMostrarLineasHorizontales As Boolean = True

	Public Property ShowHoritzontalLines As Boolean Implements IPanel.ShowHoritzontalLines
		Get
			Return _TablaMostrarLineasHorizontales
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarLineasHorizontales = value
		End Set
	End Property

	''' <summary>
	''' Indica si agrupar las filas según el valor de los datos de las rows
	''' </summary>
	Dim _TablaMostrarAgrupamiento As Boolean = False

	Public Property ShowGroupbox As Boolean Implements IPanel.ShowGroupbox
		Get
			Return _TablaMostrarAgrupamiento
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarAgrupamiento = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar los sumatorios
	''' </summary>
	Dim _TablaMostrarSumatorios As Boolean = True

	Public Property ShowTotals As Boolean Implements IPanel.ShowTotals
		Get
			Return _TablaMostrarSumatorios
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarSumatorios = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar las cabeceras de las columnas (los contenidos de las dimensiones)
	''' </summary>
	Dim _TablaMostrarCabecerasColumnas As Boolean = True

	Public Property ShowHeaders As Boolean Implements IPanel.ShowHeaders
		Get
			Return _TablaMostrarCabecerasColumnas
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarCabecerasColumnas = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar las cabeceras de las filas (los contenidos de las dimensiones)
	''' </summary>
	Dim _TablaMostrarCabecerasFilas As Boolean = False

	Public Property ShowRowHeaders As Boolean Implements IPanel.ShowRowHeaders
		Get
			Return _TablaMostrarCabecerasFilas
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarCabecerasFilas = value
		End Set
	End Property

	''' <summary>
	''' Indica si ajustar mostrar el mínimo espacio para los datos de las columnas o ocupar el máximo posible
	''' </summary>
	Dim _TablaAjustarAncho As Boolean = True

	Public Property AdjustWidth As Boolean Implements IPanel.AdjustWidth
		Get
			Return _TablaAjustarAncho
		End Get
		Set(ByVal value As Boolean)
			_TablaAjustarAncho = value
		End Set
	End Property

	''' <summary>
	''' Alternar color de fondo de las filas de la tabla
	''' </summary>
	Dim _TablaAlternarColorFilas As Boolean

	Public Property ShowZebraStripes As Boolean Implements IPanel.ShowZebraStripes
		Get
			Return _TablaAlternarColorFilas
		End Get
		Set(ByVal value As Boolean)
			_TablaAlternarColorFilas = value
		End Set
	End Property


	''' <summary>
	''' Indica si mostrar el primer filtro de búsqueda para la tabla
	''' </summary>
	Dim _TablaMostrarBusqueda As Boolean

	Public Property ShowSearchPanel As Boolean Implements IPanel.ShowSearchPanel
		Get
			Return _TablaMostrarBusqueda
		End Get
		Set(ByVal value As Boolean)
			_TablaMostrarBusqueda = value
		End Set
	End Property

	''' <summary>
	''' Pivot table totals settings. The row-total flag below depends on the row totals location.
	''' </summary>
	Public Property PivotTableColumnTotalsLocation As PivotTableColumnTotalsLocation = PivotTableColumnTotalsLocation.Right

	Public Property PivotTableShowColumnGrandTotals As Boolean = True

	Public Property PivotTableShowColumnTotals As Boolean

	Public Property PivotTableRowTotalsLocation As PivotTableRowTotalsLocation = PivotTableRowTotalsLocation.InRow

	Public Property PivotTableShowRowGrandTotals As Boolean = True

	Private _PivotTableShowRowTotals As Boolean = True

	''' <summary>
	''' With row totals located InRow, the getter always returns True whatever the stored flag says.
	''' The stored value is kept: set it to False under InRow and it still reads True, but after the
	''' location changes to another value it reads False.
	''' </summary>
	Public Property PivotTableShowRowTotals As Boolean
		Get
			If Me.PivotTableRowTotalsLocation = PivotTableRowTotalsLocation.InRow Then
				Return True
			End If

			Return Me._PivotTableShowRowTotals
		End Get

		Set(value As Boolean)
			Me._PivotTableShowRowTotals = value
		End Set
	End Property

#End Region


#Region "General Charts properties"


	''' <summary>
	''' Indica si mostrar las etiquetas identificativas de cada representación en el gráfico
	''' </summary>
	Dim _GraficoMostrarEtiquetas As Boolean

	Public Property ShowLabels As Boolean Implements IPanel.ShowLabels
		Get
			Return _GraficoMostrarEtiquetas
		End Get
		Set(ByVal value As Boolean)
			_GraficoMostrarEtiquetas = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar la leyenda
	''' </summary>
	Dim _GraficoMostrarLeyenda As Boolean = True

	Public Property ShowLegend As Boolean Implements IPanel.ShowLegend
		Get
			Return _GraficoMostrarLeyenda
		End Get
		Set(ByVal value As Boolean)
			_GraficoMostrarLeyenda = value
		End Set
	End Property

	''' <summary>
	''' Indica si animar el gráfico o si no hay animación
	''' </summary>
	Dim _GraficoAnimado As Boolean

	Public Property AnimateChart As Boolean Implements IPanel.AnimateChart
		Get
			Return _GraficoAnimado
		End Get
		Set(ByVal value As Boolean)
			_GraficoAnimado = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar la líneas de posición en el eje de coordenadas al pasar el ratón por encima de alguna de las barras
	''' </summary>
	Dim _GraficoMostrarLineasPosicion As Boolean

	Public Property ShowCrosshairLines As Boolean Implements IPanel.ShowCrosshairLines
		Get
			Return _GraficoMostrarLineasPosicion
		End Get
		Set(ByVal value As Boolean)
			_GraficoMostrarLineasPosicion = value
		End Set
	End Property

	''' <summary>
	''' Indica la paleta de colores que utilizará el gráfico
	''' </summary>
	Dim _GraficoPaletaColores As ChartPalette = ChartPalette.Default

	Public Property ChartPalete As ChartPalette Implements IPanel.ChartPalete
		Get
			Return _GraficoPaletaColores
		End Get
		Set(ByVal value As ChartPalette)
			_GraficoPaletaColores = value
		End Set
	End Property


	''' <summary>
	''' Indica si mostrar una rueda de scroll horizontal cuando no caben todas las barras del grafico
	''' </summary>
	Dim _GraficoPermitirNavegacionHorizontal As Boolean

	Public Property AllowHorizontalNavigation As Boolean Implements IPanel.AllowHorizontalNavigation
		Get
			Return _GraficoPermitirNavegacionHorizontal
		End Get
		Set(ByVal value As Boolean)
			_GraficoPermitirNavegacionHorizontal = value
		End Set
	End Property


	''' <summary>
	''' Indica si mostrar una rueda de scroll vertical cuando no caben todas las barras del grafico
	''' </summary>
	Dim _GraficoPermitirNavegacionVertical As Boolean

	Public Property AllowVerticalNavigation As Boolean Implements IPanel.AllowVerticalNavigation
		Get
			Return _GraficoPermitirNavegacionVertical
		End Get
		Set(ByVal value As Boolean)
			_GraficoPermitirNavegacionVertical = value
		End Set
	End Property


	''' <summary>
	''' Esta propiedad indica que aunque no haya ninguna serie con valores igual o inferiores a cero, de todos modos
	''' se mostrará la regla horizontal cero en el grafico
	''' </summary>
	Dim _GraficoCeroSiempreVisible As Boolean = True

	Public Property AlwaysShowZero As Boolean Implements IPanel.AlwaysShowZero
		Get
			Return _GraficoCeroSiempreVisible
		End Get
		Set(ByVal value As Boolean)
			_GraficoCeroSiempreVisible = value
		End Set
	End Property


	Public Property ChartMaxYValue As Double?

	Public Property ChartMinYValue As Double?

#End Region


#Region "Gauge"

	''' <summary>
	''' Shared default that the _TipoEstiloVelocimetro initializer copies into each new panel.
	''' Changing it later affects only panels created afterwards.
	''' </summary>
	Public Shared DefaultGaugeType As Type

	''' <summary>
	''' Valor máximo que se representará en el velocímetro
	''' </summary>
	Dim _ValorMaximoVelocimtro As Double = 100

	Public Property GaugeMaxValue As Double Implements IPanel.GaugeMaxValue
		Get
			Return _ValorMaximoVelocimtro
		End Get
		Set(ByVal value As Double)
			_ValorMaximoVelocimtro = value
		End Set
	End Property

	''' <summary>
	''' Valor mínimo que se representará en el velocímetro. POr defecto cuando se crean serán todos nullos.
	''' </summary>
	Dim _ValorMinimoVelocimtro As Double = 0

	Public Property GaugeMinValue As Double Implements IPanel.GaugeMinValue
		Get
			Return _ValorMinimoVelocimtro
		End Get
		Set(ByVal value As Double)
			_ValorMinimoVelocimtro = value
		End Set
	End Property


	''' <summary>
	''' Esta propiedad indica el estilo de velocímetro que se utilizará para representar el velocimetro.
	''' En un principio ahora mismo sólo hay MODEL nuevo, que es el que se representa
	''' </summary>
	Dim _TipoEstiloVelocimetro As Type = DefaultGaugeType

	Public Property GaugeStyleType As Type Implements IPanel.GaugeStyleType
		Get
			Return _TipoEstiloVelocimetro
		End Get
		Set(ByVal value As Type)
			_TipoEstiloVelocimetro = value
		End Set
	End Property


	''' <summary>
	''' Esta propiedad indica que color corresponderá a los valores mínimos y máximos
	''' </summary>
	Dim _VoltearColoresVelocimetro As Boolean

	Public Property GaugeFlipColors As Boolean Implements IPanel.GaugeFlipColors
		Get
			Return _VoltearColoresVelocimetro
		End Get
		Set(ByVal value As Boolean)
			_VoltearColoresVelocimetro = value
		End Set
	End Property


#End Region


#Region "Mapas"
	''' <summary>
	''' Esta propiedad al igual que la propiedad Escala, indica que se mostrará una 
	''' escala para mostrar y comprender los colores que se representan en el historial.
	''' Sólo se utilizará cuando los coloress se utilicen para identificar valores sobre el mapa.
	''' </summary>
	Dim _MapaMostrarEscala As Boolean

	Public Property MapShowScale As Boolean Implements IPanel.MapShowScale
		Get
			Return _MapaMostrarEscala
		End Get
		Set(ByVal value As Boolean)
			_MapaMostrarEscala = value
		End Set
	End Property


	''' <summary>
	''' Indica un control con los botones de navegación para hacer zoom en el mapa, mover el mapa ...
	''' </summary>
	Dim _MapaMostrarControlesNavegacion As Boolean

	Public Property MapShowNavigationControls As Boolean Implements IPanel.MapShowNavigationControls
		Get
			Return _MapaMostrarControlesNavegacion
		End Get
		Set(ByVal value As Boolean)
			_MapaMostrarControlesNavegacion = value
		End Set
	End Property

	''' <summary>
	''' Indica si mostrar la referencia a las coordenadas en las que se sitúa el cursor en cada momento con el ratón.
	''' </summary>
	Dim _MapaMostrarCoordenadas As Boolean

	Public Property MapShowCoordinates As Boolean Implements IPanel.MapShowCoordinates
		Get
			Return _MapaMostrarCoordenadas
		End Get
		Set(ByVal value As Boolean)
			_MapaMostrarCoordenadas = value
		End Set
	End Property

	Dim _MapaShapeValorMaximo As Double?

	Public Property MapShapeMaxValue As Double? Implements IPanel.MapShapeMaxValue
		Get
			Return _MapaShapeValorMaximo
		End Get
		Set(ByVal value As Double?)
			_MapaShapeValorMaximo = value
		End Set
	End Property

	Dim _MapaShapeValorMinimo As Double?

	Public Property MapShapeMinValue As Double? Implements IPanel.MapShapeMinValue
		Get
			Return _MapaShapeValorMinimo
		End Get
		Set(ByVal value As Double?)
			_MapaShapeValorMinimo = value
		End Set
	End Property

	Dim _MapaShapeNumColores As Integer = 1

	Public Property MapShapeNumColors As Integer Implements IPanel.MapShapeNumColors
		Get
			Return _MapaShapeNumColores
		End Get
		Set(ByVal value As Integer)
			_MapaShapeNumColores = value
		End Set
	End Property

	Dim _MapaShapeNumEscalas As Integer = 8

	Public Property MapShapeNumSteps As Integer Implements IPanel.MapShapeNumSteps
		Get
			Return _MapaShapeNumEscalas
		End Get
		Set(ByVal value As Integer)
			_MapaShapeNumEscalas = value
		End Set
	End Property

	Public Property MapCircleCalculateSizeFromIndicator As Boolean = True

#End Region


	''' <summary>
	''' Tipo de grafico que utilizará el panel del tipo range
	''' </summary>
	Dim _RangoTipoGrafico As RangeChartType = RangeChartType.Area

	Public Property RangeChartType As RangeChartType Implements IPanel.RangeChartType
		Get
			Return _RangoTipoGrafico
		End Get
		Set(ByVal value As RangeChartType)
			_RangoTipoGrafico = value
		End Set
	End Property


	Public Property SchedulerProperties As ISchedulerProperties


	''' <summary>
	''' Indica si mostrar marcadores sobre los puntos de las lineas. Cuando es de tipo linepoint esta propiedad no se tene
	''' en cuenta y siempre está activado. 
	''' </summary>
	Dim _GraficoMostrarMarcadores As Boolean

	''' <summary>
	''' The LinePoints type forces markers on when read, without changing the stored flag, so
	''' switching to another type brings back the stored choice.
	''' </summary>
	Public Property ShowMarkers As Boolean Implements IPanel.ShowMarkers
		Get
			Return _GraficoMostrarMarcadores Or Me.Type = Common.PanelType.LinePoints
		End Get
		Set(ByVal value As Boolean)
			_GraficoMostrarMarcadores = value
		End Set
	End Property


	''' <summary>
	''' A read turns Default into the dashboard's DefaultChartPalete, so it needs a dashboard; a
	''' write sets ChartPalete directly. CopyPanelProperties excludes this property, so a source
	''' panel's Default palette is not copied as the dashboard's concrete palette.
	''' </summary>
	Public Property GraficoPaletaColoresEfectiva As Common.ChartPalette
		Get
			If ChartPalete = Common.ChartPalette.Default Then
				Return Dashboard.DefaultChartPalete
			Else
				Return ChartPalete
			End If
		End Get
		Set(value As Common.ChartPalette)
			ChartPalete = value
		End Set
	End Property

	''' <summary>
	''' Las opciones de ordenación del gráfico pueden estar por debajo de la primera dimensión
	''' </summary>
	Private Function GraficoOrdenandoPorPrimeraDimensionEfectiva() As Boolean
		' Only charts can return True. The result is True when the query has exactly two
		' dimensions and the sort column for the effective orientation is the effective first
		' dimension. The orientation comes from the type's reading of ArgumentsSwapped.
		If Type.EsGrafico Then
			Dim intercambiadoReal = Type.SentidoRealArgumentosIntercambiados(ArgumentsSwapped)
			Return Columnas.Dimensiones.Count = 2 AndAlso Columnas.ColumnaOrden(intercambiadoReal) Is Columnas.ColumnaPrimeraDimensionEfectiva(intercambiadoReal)
		Else
			Return False
		End If
	End Function

	Private Sub CambiarOrdenSiDebe()
		' Runs only for initialized charts with exactly two useful dimensions. When the sole sort
		' column is the effective first dimension under the current orientation, SetAndReturn
		' stores that column in columnaNueva during the comparison. That same column then gets
		' Orden -1, and the effective second dimension gets Orden 0.
		If Me.IsInitialized AndAlso Type.EsGrafico AndAlso Columnas.DimensionesUtiles.Count = 2 Then
			Dim columnasOrden As List(Of QueryColumn) = Columnas.ColumnasOrden.ToList
			Dim intercambiadoReal = Type.SentidoRealArgumentosIntercambiados(ArgumentsSwapped)
			Dim columnaNueva As SydadexQueryColumn = Nothing
			' Si el orden es sólo la primera dimension, como esta cambia, lo quitamos
			If columnasOrden.Count = 1 AndAlso columnasOrden.Single Is SetAndReturn(columnaNueva, CType(Columnas.ColumnaPrimeraDimensionEfectiva(intercambiadoReal), SydadexQueryColumn)) Then
				Columnas.ColumnaSegundaDimensionEfectiva(intercambiadoReal).Orden = 0
				columnaNueva.Orden = -1
			End If
		End If
	End Sub

	''' <summary>
	''' Indica si invertir los ejes, un param array dice si se puede, o si no hay configuración previa
	''' se obtiene de la configuración general.
	''' </summary>
	Dim _GraficoArgumentosIntercambiados As Boolean

	Public Property ArgumentsSwapped As Boolean Implements IPanel.ArgumentsSwapped
		Get
			Return _GraficoArgumentosIntercambiados
		End Get
		Set(ByVal value As Boolean)
			' Sólo vale la pena ejecutar el código cuando se está inicializando el informe
			' o cuando no es la primera vez que se define
			' No ejecutarlo al principio es muy importante porque si no al deserializar 
			' un informe cambiar la primera dimensión hace que no tenga orden 1 y falle
			If Me._Consulta IsNot Nothing Then
				' CambiarOrdenSiDebe runs before the new value is stored, so it works with the
				' orientation from the previous ArgumentsSwapped. It runs whether or not the value
				' actually changes.
				CambiarOrdenSiDebe()
			End If

			_GraficoArgumentosIntercambiados = value
		End Set
	End Property


#Region "Query"

	''' <summary>
	''' Returns 0 when no query is assigned, because Nothing converts to 0 for an Integer.
	''' </summary>
	Public ReadOnly Property NumIndicadores As Integer
		Get
			If Consulta IsNot Nothing Then
				Return Consulta.NumIndicadores
			End If
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Indica si mostrar los filtros en la parte superior de los paneles o no.
	''' </summary>
	Dim _MostrarFiltros As Boolean

	Public Property ShowFilters As Boolean Implements IPanel.ShowFilters
		Get
			Return _MostrarFiltros
		End Get
		Set(ByVal value As Boolean)
			_MostrarFiltros = value
		End Set
	End Property

	''' <summary>
	''' Contiene los datos que van a definir el comportamiento de este panel. Los criterios y ordenación que define
	''' </summary>
	Private WithEvents _Consulta As SydadexQuery

	''' <summary>
	''' Setting the query rewires the event handler, links the query to the dashboard for parameters
	''' and, when the sheet is visible, asks the report to execute pending panels. The setter needs
	''' a sheet and a value that is not Nothing. The PanelQuery setter only rewires the handler,
	''' without the dashboard link or the execution.
	''' </summary>
	Public Property Consulta As SydadexQuery
		Get
			Return _Consulta
		End Get
		Set(value As SydadexQuery)
			ChangeQuery(value)
			value.ParameterDependent = Dashboard
			If Sheet.EsVisible Then
				CallParentExecute()
			End If
		End Set
	End Property

	''' <summary>
	''' _Consulta is declared WithEvents, so assigning it moves the SolicitudActualizarEvent
	''' subscription handled by UpdateQuery to the new query. It also sets query.Panel to this
	''' panel.
	''' </summary>
	Private Sub ChangeQuery(query As SydadexQuery)
		_Consulta = query
		query.Panel = Me
	End Sub

	''' <summary>
	''' Returns Nothing without a query, so callers that enumerate the result, such as
	''' DataInputColumnas, need a query.
	''' </summary>
	Private Function Columnas() As SydadexQueryColumnCollection
		If Consulta Is Nothing Then
			Return Nothing
		End If

		Return Consulta.Columns
	End Function

	Public Property PanelQuery As Common.IQuery Implements IPanel.PanelQuery
		Get
			Return Consulta
		End Get
		Set(value As Common.IQuery)
			ChangeQuery(CType(value, SydadexQuery))
		End Set
	End Property

	''' <summary>
	''' Limit used by RowsSeleccionadas when it re-matches a selection against a new result;
	''' reaching 35 matches drops the selection.
	''' </summary>
	Private Const NumeroMaximoDefilasSeleccionadasAlCambiarLaConsulta As Integer = 35

	''' <summary>
	''' Devuelve aquellos predicados que aplican sobre el panel de los cuales no se sabe que dimensiones hay
	''' usadas previamente. Un caso típico serían los predicados de parámetros, controles dinámicos... que se aplican
	''' antes de tener realmente la consulta pedida.
	''' </summary>
	Private Iterator Function PredicatesThatAffects(panel As DataPanel) As IEnumerable(Of PredicateBase)
		' Called on another panel with the current panel as argument. It yields those of the other
		' panel's enabled predicates that the argument panel, asked through
		' IsAffectedByPanelPredicate, reports as affecting it. It yields nothing when the query or
		' its predicates are missing.
		If Consulta?.Predicates IsNot Nothing Then
			For Each predicateBase As PredicateBase In Consulta.Predicates.EnabledPredicates
				If panel.IsAffectedByPanelPredicate(Me, predicateBase) Then
					Yield predicateBase
				End If
			Next
		End If
	End Function

	<Obsolete("TODO: Aquí si hay algún filtro combinado OR podría darse el caso de que se combine con otros filtros AND y de errores de sintaxy")>
	Friend Function AditionalFilters() As List(Of String)


		' Collects filter texts from three sources in order: the parent report's filters for this
		' query; enabled predicates of other panels on the same sheet that affect this panel and
		' are compatible with its query; and the selection filters of every panel returned by
		' PanelsThatSelectionAffectMe. Duplicates are kept here and removed by RenreVo when it
		' joins the texts.
		Dim filtros As New List(Of String)

		If ParentReport IsNot Nothing Then
			Dim list = ParentReport.FiltersFor(Consulta).ToList
			If list.Count > 0 Then
				filtros.AddRange(list)
			End If
		End If

		Dim predicados As New List(Of PredicateBase)
		' Predicates are gathered first and checked for compatibility afterwards. An incompatible
		' predicate is left out without any error.
		If Sheet IsNot Nothing Then
			For Each panel In Sheet.Paneles
				If panel IsNot Me Then
					For Each p In panel.PredicatesThatAffects(Me)
						predicados.Add(p)
					Next
				End If
			Next

			For Each p In predicados
				If Consulta.EsCompatibleCon(p) Then
					filtros.Add(p.RenreVo)
				End If
			Next
		End If
		' This step runs even without a sheet, but PanelsThatSelectionAffectMe needs a parent
		' report.
		filtros.AddRange(PanelsThatSelectionAffectMe.SelectMany(Function(p) p.SelectionFilters))

		Return filtros
	End Function


	''' <summary>
	''' Método que devuelve la sentencia RenreVo asociada a la consulta que se define actualmente para el panel
	''' Es pública sólo por motivos de Testing
	''' </summary>
	Public Function RenreVo() As String Implements Common.IRenreVoStringQuery.RenreVo
		' The seed is Nothing when there is no parent report. The text is produced through
		' MemRenreVo with that seed. Inside, the additional filters are deduplicated and joined
		' with a line break and AND, then passed to the query with the dashboard's assigned
		' parameters. For example, a=1, b=2, a=1 becomes a=1, a line break, then AND b=2.
		Dim semilla = ParentReport?.RememberRenreVoSeed

		Return MemRenreVo.GetOrMemorize(semilla,
			Function()
				Dim andFilters = AditionalFilters()
				Dim filtros = String.Join(vbCrLf + "AND ", andFilters.Distinct)

				Return Consulta.RenreVoSinGuids(filtros, Dashboard.Parameters.OnlyAssigned())
			End Function)
	End Function

	''' <summary>
	''' Strips the Guids from this panel's full text through the catalog. The query's own
	''' RenreVoSinGuids is a different call, which takes filters and parameters.
	''' </summary>
	Public Function RenreVoSinGuids() As String
		Return CType(Catalogo(), ICatalog).RemoveGuids(RenreVo())
	End Function

	Private ReadOnly MemRenreVo As New Memorizer(Of String)
#End Region

#Region "Selección de filas"

	''' <summary>
	''' Current selection; Nothing means no selection.
	''' </summary>
	Dim Seleccion As FilasSeleccionadas

	''' <summary>
	''' Shared by every panel. While it is True, selections behave as if Ctrl were held, so a new
	''' selection does not clear other panels' selections.
	''' </summary>
	Friend Shared SimulatingCtrlKeyPressed As Boolean

	Public ReadOnly Property TieneSeleccion As Boolean
		Get
			Return Not Seleccion.IsNullOrEmpty
		End Get
	End Property

	Public ReadOnly Property RowViewsSeleccionadas As IEnumerable(Of DataRowView)
		Get
			' Walks the default view, whose row-state filter also includes rows marked as deleted,
			' and keeps the views whose rows the selection reports as selected.
			Return (From r As DataRowView In DataTable.DefaultView Where Seleccion.EstaSeleccionado(r.Row)).ToList()
		End Get
	End Property

	''' <summary>
	''' While the first originally selected row is still attached, the original rows are returned
	''' unchanged. Once it is detached, the selection is matched again against the current
	''' DataTable, and 35 or more matches give an empty list instead: 34 matches are returned, while
	''' 35 are dropped.
	''' </summary>
	Public Property RowsSeleccionadas As IEnumerable(Of DataRow)
		Get
			If TieneSeleccion Then
				If Seleccion.DataRowsIniciales.First.RowState = DataRowState.Detached Then
					' Take stops at 35 matches, so the scan never collects more rows than the
					' limit.
					Dim filas = (From fila As DataRow In DataTable.Rows Where Seleccion.EstaSeleccionado(fila)).Take(NumeroMaximoDefilasSeleccionadasAlCambiarLaConsulta).ToList
					If filas.Count >= NumeroMaximoDefilasSeleccionadasAlCambiarLaConsulta Then
						Return {}
					Else
						Return filas
					End If
				Else
					Return Seleccion.DataRowsIniciales
				End If
			Else
				Return {}
			End If
		End Get
		Set(nf As IEnumerable(Of DataRow))

			' Passing Nothing, an empty sequence or as many rows as the table holds clears the
			' selection, so selecting every row behaves like selecting none; execution is then
			' requested only if something was selected before. Otherwise, other affecting panels
			' may be cleared first. The timestamp is set only on the first selection, so adding
			' rows keeps the original time. A new selection is then built and execution requested.
			Dim yaEstabaSeleccionados As Boolean = TieneSeleccion

			If nf Is Nothing OrElse nf.Count = 0 OrElse (DataTable IsNot Nothing AndAlso nf.Count = DataTable.Rows.Count) Then
				Seleccion = Nothing
				If yaEstabaSeleccionados Then
					CallParentExecute()
				End If
			Else
				If NeedClearSelectionOnOtherPanels() Then
					ClearSelectionOnOtherPanels()
				End If

				If Not yaEstabaSeleccionados Then
					TimestampSeleccion = Date.Now
				End If

				Seleccion = New FilasSeleccionadas(Consulta, nf)
				CallParentExecute()

			End If
		End Set
	End Property


	''' <summary>
	''' Clearing happens only when this panel propagates filters, the sheet uses Full propagation
	''' and Ctrl is not held, real or simulated.
	''' </summary>
	Private Function NeedClearSelectionOnOtherPanels() As Boolean
		Return AllowPropagateFilters AndAlso Sheet.PropagationMode = PropagationMode.Full AndAlso Not IsCtrlKeyPressed()
	End Function

	Private Function IsCtrlKeyPressed() As Boolean
		Return Device.IsControlKeyDown OrElse SimulatingCtrlKeyPressed
	End Function

	''' <summary>
	''' Clears the selection of each panel that affects this one; those panels are not asked to
	''' execute again here.
	''' </summary>
	Private Sub ClearSelectionOnOtherPanels()
		For Each p In PanelsThatSelectionAffectMe()
			p.ClearSelection()
		Next
	End Sub

	''' <summary>
	''' Does not request execution; the RowsSeleccionadas setter does that afterwards.
	''' </summary>
	Friend Sub ClearSelection()
		Seleccion = Nothing
		ValoresSeleccionados = {}
	End Sub

	Public Property ValoresSeleccionados As IEnumerable(Of Object)


	''' <summary>
	''' Starts at Date.MaxValue, so a panel that has never selected anything sorts after every panel
	''' that has.
	''' </summary>
	Dim _TimestampSeleccion As Date = Date.MaxValue

	''' <summary>
	''' Reports Date.MaxValue whenever there is no selection, even if an older time is stored, so a
	''' cleared panel never counts as having selected earlier than another.
	''' </summary>
	Friend Property TimestampSeleccion As Date
		Get
			If TieneSeleccion Then
				Return _TimestampSeleccion
			End If
			Return Date.MaxValue
		End Get
		Set(value As Date)
			_TimestampSeleccion = value
		End Set
	End Property


	''' <summary>
	''' All panels of the parent report except this one, on any sheet; empty without a report.
	''' </summary>
	Public Function PanelesHermanos() As IEnumerable(Of DataPanel)
		If ParentReport Is Nothing Then
			Return {}
		End If
		Return ParentReport.Panels.Where(Function(p) p IsNot Me).ToList()
	End Function

	''' <summary>
	''' Decides which panels' selections filter this one; only panels on the same sheet that
	''' propagate filters qualify. In Full mode a panel qualifies if its selection is older than
	''' this one's, or always when this panel does not propagate. If A selects first and B second, A
	''' filters B but not the reverse, and any panel with a selection filters a panel without one.
	''' In LeftToRight mode only panels placed before this one in the report's panel order qualify.
	''' </summary>
	Friend Iterator Function PanelsThatSelectionAffectMe() As IEnumerable(Of DataPanel)
		Dim panelActualAlcanzado As Boolean = False
		For Each p In ParentReport.Panels
			If p Is Me Then
				panelActualAlcanzado = True
			ElseIf p.Sheet Is Sheet AndAlso p.AllowPropagateFilters Then
				If Sheet.PropagationMode = PropagationMode.Full Then
					If Not AllowPropagateFilters Or p.TimestampSeleccion < TimestampSeleccion Then
						Yield p
					End If
				ElseIf Sheet.PropagationMode = PropagationMode.LeftToRight And Not panelActualAlcanzado Then
					Yield p
				End If
			End If
		Next
	End Function

	''' <summary>
	''' Yields the RenreVo filter texts of the current selection; dependent panels read them through
	''' AditionalFilters.
	''' </summary>
	Friend Iterator Function SelectionFilters() As IEnumerable(Of String)
		If Seleccion IsNot Nothing Then
			For Each filtro As String In Seleccion.RenreVo()
				Yield filtro
			Next
		End If
	End Function

	''' <summary>
	''' Same filter texts as SelectionFilters, wrapped as predicates bound to this panel's catalog
	''' and the dashboard's parameters.
	''' </summary>
	Friend Iterator Function SelectionToPredicates() As IEnumerable(Of PredicateSelectedRow)
		If TieneSeleccion Then
			For Each filtro As String In Seleccion.RenreVo()
				Yield New PredicateSelectedRow(filtro, Catalogo()) With {.ParameterDependent = Dashboard}
			Next
		End If
	End Function

#End Region


#Region "Data"

	''' <summary>
	''' Raised on every assignment of DataTable, Nothing included, after the pivot cache has been
	''' invalidated.
	''' </summary>
	Public Event QueryUpdated As EventHandler

	''' <summary>
	''' Starts as the shared empty table and goes back to it whenever Nothing is assigned, so
	''' DataTable never returns Nothing.
	''' </summary>
	Dim _DataTable As DataTable = EmptyDataTable

	Public Property DataTable As DataTable
		Get
			Return _DataTable
		End Get
		Set(ByVal value As DataTable)
			If value Is Nothing Then
				_DataTable = EmptyDataTable
			Else
				_DataTable = value
				' Re-applies the selection to the new rows. The getter re-matches detached rows
				' against the new table, and the setter then rebuilds or clears the selection,
				' which can itself request execution from the parent report.
				RowsSeleccionadas = RowsSeleccionadas
				' With automatic execution off, and outside tests, each new result makes the
				' report execute its pending panels, so panels still waiting can run once this one
				' has produced data.
				If IsInitialized AndAlso Not Dashboard.ExecuteQueriesAutomatically AndAlso Not CurrentDomain.IsTesting Then
					ParentReport.Panels.ExecutePending()
				End If
			End If
			' Invalidates the pivot cache, so DataTablePivotado rebuilds from the new table on its
			' next call.
			DataTablePivotadoActualizado = False

			RaiseEvent QueryUpdated(Me, EventArgs.Empty)
		End Set
	End Property

	Private Shared EmptyDataTable As New DataTable

	Dim _DataTablePivotado As New DataTable

	''' <summary>
	''' Rebuilds only when the cache is stale, the panel is Updated and there are at most two
	''' enabled dimensions; otherwise the previous pivoted table is returned. With no dimension the
	''' whole table is pivoted, with one the pivot uses that dimension, and with two and exactly one
	''' indicator PivotTableFiltrando receives the second dimension, the first and that indicator.
	''' Two dimensions with several indicators rebuild nothing, yet the cache is still marked
	''' current.
	''' </summary>
	Public Function DataTablePivotado() As DataTable
		Dim dimensiones As List(Of QueryColumn) = (From c In Consulta.Columns.Dimensiones Where c.IsEnabled).ToList

		If Not DataTablePivotadoActualizado AndAlso Estado = PanelState.Updated AndAlso dimensiones.Count <= 2 Then
			If dimensiones.Count = 0 Then
				_DataTablePivotado = PivotTable(DataTable, Nothing)
			Else
				Dim primeraDimension = dimensiones.FirstOrDefault
				Dim indicadores = Consulta.Columns.Indicadores

				If dimensiones.Count = 1 Then
					' The last argument is True unless the first dimension is sorted by indicator;
					' its list of values is passed along as well.
					_DataTablePivotado = PivotTable(DataTable, primeraDimension.AliasInterno, primeraDimension.ListOfValues, primeraDimension.ModoOrden <> OrderMode.SortedByIndicator)
				ElseIf dimensiones.Count = 2 AndAlso indicadores.Count = 1 Then
					Dim segundaDimension As QueryColumn = dimensiones.ElementAt(1)
					_DataTablePivotado = PivotTableFiltrando(DataTable, segundaDimension.AliasInterno, primeraDimension.AliasInterno, indicadores.Single.AliasInterno, primeraDimension.ListOfValues, primeraDimension.ModoOrden <> OrderMode.SortedByIndicator)
				End If
			End If

			DataTablePivotadoActualizado = True
		End If

		Return _DataTablePivotado
	End Function


	''' <summary>
	''' Pivot tables always use the pivoted table. Charts use it only when the type allows swapping,
	''' the effective swap is on and there is exactly one dimension. Every other case uses the raw
	''' result, and the chart and map warning checks read whichever table this returns.
	''' </summary>
	Public ReadOnly Property DataTableActivo As DataTable
		Get
			If Type = PanelType.PivotTable Then
				Return DataTablePivotado()
			ElseIf Type.EsGrafico AndAlso Type.PermiteIntercambiarArgumentos AndAlso Type.SentidoRealArgumentosIntercambiados(ArgumentsSwapped) AndAlso Consulta.Columns.Dimensiones.Count = 1 Then
				Return DataTablePivotado()
			Else
				Return DataTable
			End If
		End Get
	End Property


	''' <summary>
	''' False after each DataTable assignment, and True once DataTablePivotado has passed through
	''' its rebuild branch.
	''' </summary>
	Friend DataTablePivotadoActualizado As Boolean

	''' <summary>
	''' Moving columns only reorders them, so it triggers no run; any other update request does.
	''' When the query has no columns left, the current rows are cleared first, so the table empties
	''' at once.
	''' </summary>
	Private Sub UpdateQuery(sender As Object, e As EventArgs) Handles _Consulta.SolicitudActualizarEvent
		If Not TypeOf e Is Collections.Specialized.NotifyCollectionChangedEventArgs OrElse DirectCast(e, Collections.Specialized.NotifyCollectionChangedEventArgs).Action <> Collections.Specialized.NotifyCollectionChangedAction.Move Then

			If Consulta.Columns.Count = 0 Then
				DataTable.Rows.Clear()
			End If
			CallParentExecute()
		End If
	End Sub


	Dim _UltimoLog As LogQuery

	''' <summary>
	''' Set by ExcuteAsync at the start of each run. Estado compares its RenreVo with the current
	''' one, TextoError and TextoAdvertencia read its exception, and the Expired flag is stored on
	''' it.
	''' </summary>
	Public Property UltimoLog As LogQuery
		Get
			Return _UltimoLog
		End Get
		Set(ByVal value As LogQuery)
			_UltimoLog = value
		End Set
	End Property

#End Region


#Region "Copy"
	''' <summary>
	''' Clones the panel by serializing and deserializing it, then attaches the copy to the same
	''' sheet with a cloned query, marks it initialized and adds it to the sheet's panels. The sheet
	''' is set before the query because the Consulta setter reads Sheet and Dashboard.
	''' </summary>
	Public Function Duplicar() As DataPanel
		Dim copia As DataPanel = ExtensionesDeObject_Sql.SydadexSerialize(Me).SydadexDeserialize(Of DataPanel)()
		copia.Sheet = Sheet
		copia.Consulta = CType(Consulta.Clone(), SydadexQuery)
		copia._IsInitialized = True
		Sheet.Paneles.Add(copia)
		Return copia
	End Function

	''' <summary>
	''' Removes the panel only if the sheet still lists it, so repeated calls change nothing more.
	''' </summary>
	Public Sub Eliminar()
		If Sheet.Paneles.Contains(Me) Then
			Sheet.Paneles.Remove(Me)
		End If
	End Sub
#End Region


#Region "Expired"

	''' <summary>
	''' Indica que un cálculo ha sido extraído de la base de datos y no puede ser empleado.
	''' </summary>
	Public Property Expired As Boolean
		Get
			' True only when a last log exists and is marked as expired; a panel with no log is
			' not expired.
			Return UltimoLog IsNot Nothing AndAlso UltimoLog.Expired
		End Get
		Set(ByVal value As Boolean)
			' Marks the last log as expired, so Estado stops treating that result as current.
			If UltimoLog IsNot Nothing Then
				UltimoLog.Expired = True
			End If
		End Set
	End Property

#End Region


#Region "DataInput"

	Dim _DataInputAdmiteEliminar As Boolean

	Public Property DataInputAllowDelete As Boolean Implements IPanel.DataInputAllowDelete
		Get
			Return _DataInputAdmiteEliminar
		End Get
		Set(ByVal value As Boolean)
			_DataInputAdmiteEliminar = value
		End Set
	End Property

	Dim _DataInputAdmiteInsertar As Boolean

	Public Property DataInputAllowInsert As Boolean Implements IPanel.DataInputAllowInsert
		Get
			Return _DataInputAdmiteInsertar
		End Get
		Set(ByVal value As Boolean)
			_DataInputAdmiteInsertar = value
		End Set
	End Property


	Dim _DataInputAccionDeNegocioParaRows As String

	Public Property DataInputBussinessActionForRows As String Implements IPanel.DataInputBussinessActionForRows
		Get
			Return _DataInputAccionDeNegocioParaRows
		End Get
		Set(ByVal value As String)
			_DataInputAccionDeNegocioParaRows = value
		End Set
	End Property

	Dim _DataInputAccionDeNegocioAlPrincipio As String

	Public Property DataInputBussinessActionAtBeginning As String Implements IPanel.DataInputBussinessActionAtBeginning
		Get
			Return _DataInputAccionDeNegocioAlPrincipio
		End Get
		Set(ByVal value As String)
			_DataInputAccionDeNegocioAlPrincipio = value
		End Set
	End Property

	Dim _DataInputAccionDeNegocioAlFinal As String

	Public Property DataInputBussinessActionAtEnd As String Implements IPanel.DataInputBussinessActionAtEnd
		Get
			Return _DataInputAccionDeNegocioAlFinal
		End Get
		Set(ByVal value As String)
			_DataInputAccionDeNegocioAlFinal = value
		End Set
	End Property


	''' <summary>
	''' Needs the dashboard to allow data input and at least one query column whose data input type
	''' is not None.
	''' </summary>
	Public ReadOnly Property EsPanelDataInput As Boolean
		Get
			Return DashboardAllowDataInput AndAlso DataInputColumnas().Any
		End Get
	End Property


	''' <summary>
	''' Each column is cast to SydadexQueryColumn during enumeration, so a column of any other type
	''' throws at that point.
	''' </summary>
	Public Function DataInputColumnas() As IEnumerable(Of IQueryColumn)
		Return From c As SydadexQueryColumn In Columnas() Where c.DataInputType <> ColumnDataInputType.None
	End Function


	Public ReadOnly Property DashboardAllowDataInput As Boolean
		Get
			Return Dashboard.AllowDataInput
		End Get
	End Property


	''' <summary>
	''' Works on a copy of the changed rows from GetChanges, which is Nothing when nothing changed.
	''' It runs the start action, then one action per changed row, then the end action, each only
	''' when its text is set, all on the dashboard's active data source. The first exception stops
	''' the sequence: a SydadexException is kept as it is, and any other exception is wrapped with
	''' its message. Either way the collected log is appended to LogDataInput.
	''' </summary>
	Public Sub AceptarCambios()
		Dim dtCambios = DataTable.GetChanges
		If dtCambios IsNot Nothing Then
			Dim log As New System.Text.StringBuilder

			Dim context = New EngineContext()

			Dim excepcion As Exception = Nothing
			context.Connection = Dashboard.DataSourceActivo()

			Try
				If Not DataInputBussinessActionAtBeginning.IsNullOrEmpty Then
					EjecutarAccionDeNegocioAlPrincipio(context, log)
				End If

				If Not DataInputBussinessActionForRows.IsNullOrEmpty Then
					EjecutarAccionesDeNegocioParaRows(dtCambios, context, log)
				End If

				If Not DataInputBussinessActionAtEnd.IsNullOrEmpty Then
					EjecutarAccionDeNegocioAlFinal(context, log)
				End If
			Catch ex As SydadexException
				excepcion = ex
			Catch ex As Exception
				' Las SQLException de .Net SÍ que deben de tratarse por separado para mostrarse bien
				excepcion = New SydadexException(String.Format(ErrorInsertingDataColonParameterParameter, ex.Message), ex, False)
			Finally
				If excepcion IsNot Nothing Then
					Box(excepcion, log.ToString)
				Else
					' ExcuteAsync is started without being awaited, so the success message can
					' appear while the refresh is still running.
					ExcuteAsync()
					Box(ActionExecutedSuccessfully)
				End If

				LogDataInput.AppendLine(TitleBetweenHyphensExecutionUpperCase)
				LogDataInput.AppendLine(log.ToString)
			End Try
		Else
			BoxWarning(NoChangesDetected)
		End If
	End Sub

	''' <summary>
	''' Grows with each call to AceptarCambios, which adds a title line and that run's log; nothing
	''' here clears it.
	''' </summary>
	Public ReadOnly LogDataInput As New System.Text.StringBuilder

	''' <summary>
	''' For each changed row, the row's values are applied into the action text, which is then
	''' logged, executed, and the row accepted in the changes table. An exception on one row leaves
	''' the later rows unexecuted and skips the end action.
	''' </summary>
	Private Sub EjecutarAccionesDeNegocioParaRows(dtCambios As DataTable, context As EngineContext, log As Text.StringBuilder)
		For Each r As DataRow In dtCambios.Rows
			Dim ds = context.Connection
			Dim sentencia = r.ToExpressionDictionary.ApplyValues(DataInputBussinessActionForRows)
			log.AppendLine(sentencia)
			log.AppendLine()
			ds.ExecuteNonQuery(sentencia, Nothing)
			r.AcceptChanges()
			log.AppendLine()
			log.AppendLine()
			log.AppendLine()
		Next
		log.AppendLine(EachRowActionExecutedSuccessfully)
	End Sub

	''' <summary>
	''' The start and end actions run their text unchanged with no parameters, and log their success
	''' line only if the call returns.
	''' </summary>
	Private Sub EjecutarAccionDeNegocioAlPrincipio(context As EngineContext, log As Text.StringBuilder)
		context.Connection.ExecuteNonQuery(DataInputBussinessActionAtBeginning, Nothing)
		log.AppendLine(InitialActionExecutedSuccessfully)
	End Sub

	Private Sub EjecutarAccionDeNegocioAlFinal(context As EngineContext, log As Text.StringBuilder)
		context.Connection.ExecuteNonQuery(DataInputBussinessActionAtEnd, Nothing)
		log.AppendLine(EndActionExecutedSuccessfully)
	End Sub

	''' <summary>
	''' Reverts every row to its last accepted values and drops added rows; the database is not
	''' touched.
	''' </summary>
	Public Sub DescartarCambios()
		DataTable.RejectChanges()
	End Sub

#End Region


#Region "Estado"

	''' <summary>
	''' All four conditions must hold: a query with columns, a visible sheet, the state Pending
	''' (PendingSelection does not qualify) and automatic execution enabled on the dashboard.
	''' </summary>
	Public Function TieneQueEjecutarse() As Boolean
		Return ConsultaBienDefinida AndAlso Sheet.EsVisible AndAlso Estado = PanelState.Pending AndAlso Dashboard.ExecuteQueriesAutomatically
	End Function

	''' <summary>
	''' Iguala las propiedades de presentación ... entre los paneles, es decir que el panel
	''' que llama modifica las propiedades de presentación del que se le pasa para que sean iguales. La consulta no sale
	''' afectada.
	''' </summary>
	''' <param name="p"> Panel cuyas propiedades se sustituyen</param>
	Public Sub CopyPanelProperties(p As DataPanel)
		' Esto es necesario para que refresque correctamente las propiedades dependientes del informe recién puesto
		p.Sheet = Sheet
		' p is first given this panel's sheet. Reflection then reads every public property that
		' can be read and written from p and writes it to this panel, skipping the sheet, the
		' query, the identifier and the effective palette. Finally this panel receives a clone of
		' p's query through the Consulta setter, which may request execution.
		Dim propiedadesColumnasDinamicas = Me.GetType().GetProperties.Where(Function(prop) prop.CanWrite AndAlso prop.CanRead AndAlso Not {"Sheet", "Consulta", "Query", "Guid", NameOf(GraficoPaletaColoresEfectiva)}.Contains(prop.Name))
		For Each pif In propiedadesColumnasDinamicas
			pif.SetValue(Me, pif.GetValue(p))
		Next

		Me.Consulta = CType(p.Consulta.Clone(), SydadexQuery)
	End Sub


	''' <summary>
	''' Marking the last log as expired moves Estado away from Updated before the forced request
	''' reaches the parent report.
	''' </summary>
	Public Sub ReejecutarConsulta()
		Expired = True
		CallParentForceExecute()
	End Sub

	''' <summary>
	''' True when this panel demands a selection but has none; panels that depend on it then wait.
	''' </summary>
	Friend Function ImpideEjecuionEnPanelesDependientes() As Boolean
		Return IsSelectionRequired AndAlso Not TieneSeleccion
	End Function

	''' <summary>
	''' True when any panel whose selection affects this one is blocking. Estado then reports
	''' PendingSelection, and ExcuteAsync returns without running.
	''' </summary>
	Friend Function IsPendingForPreviousSelection() As Boolean
		Return PanelsThatSelectionAffectMe.Any(Function(p) p.ImpideEjecuionEnPanelesDependientes)
	End Function

	''' <summary>
	''' Does nothing until the panel is initialized, so assignments made during construction or
	''' before Initialize do not start any run; it also needs a parent report.
	''' </summary>
	Private Sub CallParentExecute()
		If IsInitialized Then
			ParentReport.ExecutePendingPanels()
		End If
	End Sub

	Private Sub CallParentForceExecute()
		If IsInitialized Then
			ParentReport.ForceExecutePendingPanels()
		End If
	End Sub

	''' <summary>
	''' Each run creates a new LogQuery, makes it UltimoLog before executing and clears the table,
	''' so Estado decides from the new log. Outside tests the query runs on a background task. The
	''' result is stored only if no newer run has replaced UltimoLog meanwhile: if run 1 is still
	''' going when run 2 starts, run 1's result is discarded. A failed run returns Nothing, which
	''' leaves the empty table in place.
	''' </summary>
	Public Async Sub ExcuteAsync()
		If Not IsPendingForPreviousSelection() Then
			Dim log As New LogQuery()
			UltimoLog = log
			DataTable = Nothing
			Dim resultado As DataTable = Nothing
			If CurrentDomain.IsTesting Then
				resultado = ExecuteQuery(log)
			Else
				Dim accion As New SessionActionEntity(SessionActionType.ExecuteQuery, Nothing)
				Await Task.Run(Sub() resultado = ExecuteQuery(log))
				accion.SetDurationAndDone()
			End If

			If UltimoLog Is log Then
				DataTable = resultado
			End If
		End If
	End Sub

	''' <summary>
	''' Cancels any request still running for this panel before starting a new one, names the
	''' request after the panel, records it in RenreVoRequests and on the log, and runs it through
	''' the catalog. Exceptions are stored in the log, where TextoError or TextoAdvertencia pick
	''' them up, and the method then returns Nothing.
	''' </summary>
	Private Function ExecuteQuery(log As LogQuery) As DataTable
		log.SheetName = Sheet.Nombre
		log.PanelName = Name

		RunningRequest?.Cancel()

		Try
			Dim request As New RenreVoExecutionRequest(RenreVo(), Catalogo.EngineContext()) With {.Name = Literals.PanelQuery}
			' A panel with a name gets that name added in parentheses after the literal request
			' name.
			If Not Name.IsNullOrEmpty Then
				request.Name &= " " & Name.Entreparentesis
			End If
			RunningRequest = request
			RenreVoRequests.Add(request)
			log.RenreVoExecutionRequest = request
			Return Catalogo.ExecuteQuery(request)

		Catch ex As Exception
			log.Exception = ex
			Return Nothing
		End Try
	End Function

	Dim RunningRequest As RenreVoExecutionRequest

	''' <summary>
	''' Every request this panel issues is appended here in order.
	''' </summary>
	Public ReadOnly RenreVoRequests As New List(Of RenreVoExecutionRequest)

#End Region


#Region "Nested types"

	''' <summary>
	''' Read-only debugging view of a panel. Each property reads the live panel on every access, so
	''' reading Estado through it can raise EstadoCambiado. PanelesDeLosQueDepende wraps each
	''' affecting panel in a new view as it is enumerated.
	''' </summary>
	Public Class PanelDebug
		Implements IPanel_Debug

		Private ReadOnly Panel As DataPanel
		Public ReadOnly Property Estado As PanelState Implements IPanel_Debug.Estado
			Get
				Return Panel.Estado
			End Get
		End Property

		Public ReadOnly Property TextoError As String Implements IPanel_Debug.TextoError
			Get
				Return Panel.TextoError
			End Get
		End Property

		Public ReadOnly Property TextoAdvertencia As String Implements IPanel_Debug.TextoAdvertencia
			Get
				Return Panel.TextoAdvertencia
			End Get
		End Property

		''' <summary>
		''' Runs the table rules whatever the panel's type, whereas TextoAdvertencia applies them
		''' only to table types; it needs a query.
		''' </summary>
		Public ReadOnly Property TextoErrorTablas As String Implements IPanel_Debug.TextoErrorTablas
			Get
				Return TablesVerifications(Panel.Consulta.Columns, Panel.Type)
			End Get
		End Property

		Public ReadOnly Property TieneErrorOAdvertencia() As Boolean Implements IPanel_Debug.TieneErrorOAdvertencia
			Get
				Return Panel.TieneErrorOAdvertencia
			End Get
		End Property

		Public ReadOnly Property ConsultaBienDefinida As Boolean Implements IPanel_Debug.ConsultaBienDefinida
			Get
				Return Panel.ConsultaBienDefinida
			End Get
		End Property

		Public ReadOnly Property TieneSheet As Boolean Implements IPanel_Debug.TieneSheet
			Get
				Return Panel.Sheet IsNot Nothing
			End Get
		End Property

		Public ReadOnly Property SheetEsVisible As Boolean Implements IPanel_Debug.SheetEsVisible
			Get
				Return TieneSheet AndAlso Panel.Sheet.EsVisible
			End Get
		End Property

		Public ReadOnly Property TieneReport As Boolean Implements IPanel_Debug.TieneReport
			Get
				Return Panel.ParentReport IsNot Nothing
			End Get
		End Property

		Public ReadOnly Property PanelesDeLosQueDepende As IEnumerable(Of IPanel_Debug) Implements IPanel_Debug.PanelesDeLosQueDepende
			Get
				Return Panel.PanelsThatSelectionAffectMe.Select(Function(p) New PanelDebug(p))
			End Get
		End Property

		Public ReadOnly Property Name As String Implements IPanel_Debug.Name
			Get
				Return Panel.Name
			End Get
		End Property

		Public ReadOnly Property Query1 As IQuery Implements IPanel_Debug.Query1
			Get
				Return Panel.Consulta
			End Get
		End Property

		Public ReadOnly Property Type As PanelType Implements IPanel_Debug.Type
			Get
				Return Panel.Type
			End Get
		End Property

		Public ReadOnly Property LockQuery As Boolean Implements IPanel_Debug.LockQuery
			Get
				Return Panel.LockQuery
			End Get
		End Property

		Public ReadOnly Property ShowFilters As Boolean Implements IPanel_Debug.ShowFilters
			Get
				Return Panel.ShowFilters
			End Get
		End Property

		Public ReadOnly Property AllowMoveColumns As Boolean Implements IPanel_Debug.AllowMoveColumns
			Get
				Return Panel.AllowMoveColumns
			End Get
		End Property

		Public ReadOnly Property IsSelectionRequired As Boolean Implements IPanel_Debug.IsSelectionRequired
			Get
				Return Panel.IsSelectionRequired
			End Get
		End Property

		Public ReadOnly Property GridFormat As String Implements IPanel_Debug.GridFormat
			Get
				Return Panel.GridFormat
			End Get
		End Property

		Public ReadOnly Property DynamicGridFormat As String Implements IPanel_Debug.DynamicGridFormat
			Get
				Return Panel.DynamicGridFormat
			End Get
		End Property

		Public ReadOnly Property AllowSorting As Boolean Implements IPanel_Debug.AllowSorting
			Get
				Return Panel.AllowSorting
			End Get
		End Property

		Public ReadOnly Property AllowFilterResult As Boolean Implements IPanel_Debug.AllowFilterResult
			Get
				Return Panel.AllowFilterResult
			End Get
		End Property

		Public ReadOnly Property TableCellMerge As Boolean Implements IPanel_Debug.TableCellMerge
			Get
				Return Panel.TableCellMerge
			End Get
		End Property

		Public ReadOnly Property ShowVerticalLines As Boolean Implements IPanel_Debug.ShowVerticalLines
			Get
				Return Panel.ShowVerticalLines
			End Get
		End Property

		Public ReadOnly Property ShowHoritzontalLines As Boolean Implements IPanel_Debug.ShowHoritzontalLines
			Get
				Return Panel.ShowHoritzontalLines
			End Get
		End Property

		Public ReadOnly Property ShowZebraStripes As Boolean Implements IPanel_Debug.ShowZebraStripes
			Get
				Return Panel.ShowZebraStripes
			End Get
		End Property

		Public ReadOnly Property ShowGroupbox As Boolean Implements IPanel_Debug.ShowGroupbox
			Get
				Return Panel.ShowGroupbox
			End Get
		End Property

		Public ReadOnly Property ShowTotals As Boolean Implements IPanel_Debug.ShowTotals
			Get
				Return Panel.ShowTotals
			End Get
		End Property

		Public ReadOnly Property ShowHeaders As Boolean Implements IPanel_Debug.ShowHeaders
			Get
				Return Panel.ShowHeaders
			End Get
		End Property

		Public ReadOnly Property ShowRowHeaders As Boolean Implements IPanel_Debug.ShowRowHeaders
			Get
				Return Panel.ShowRowHeaders
			End Get
		End Property

		Public ReadOnly Property AdjustWidth As Boolean Implements IPanel_Debug.AdjustWidth
			Get
				Return Panel.AdjustWidth
			End Get
		End Property

		Public ReadOnly Property ShowSearchPanel As Boolean Implements IPanel_Debug.ShowSearchPanel
			Get
				Return Panel.ShowSearchPanel
			End Get
		End Property

		Public ReadOnly Property AllowHorizontalNavigation As Boolean Implements IPanel_Debug.AllowHorizontalNavigation
			Get
				Return Panel.AllowHorizontalNavigation
			End Get
		End Property

		Public ReadOnly Property AllowVerticalNavigation As Boolean Implements IPanel_Debug.AllowVerticalNavigation
			Get
				Return Panel.AllowVerticalNavigation
			End Get
		End Property

		Public ReadOnly Property ArgumentsSwapped As Boolean Implements IPanel_Debug.ArgumentsSwapped
			Get
				Return Panel.ArgumentsSwapped
			End Get
		End Property

		Public ReadOnly Property ShowLabels As Boolean Implements IPanel_Debug.ShowLabels
			Get
				Return Panel.ShowLabels
			End Get
		End Property

		Public ReadOnly Property ShowLegend As Boolean Implements IPanel_Debug.ShowLegend
			Get
				Return Panel.ShowLegend
			End Get
		End Property

		Public ReadOnly Property AnimateChart As Boolean Implements IPanel_Debug.AnimateChart
			Get
				Return Panel.AnimateChart
			End Get
		End Property

		Public ReadOnly Property ShowMarkers As Boolean Implements IPanel_Debug.ShowMarkers
			Get
				Return Panel.ShowMarkers
			End Get
		End Property

		Public ReadOnly Property ShowCrosshairLines As Boolean Implements IPanel_Debug.ShowCrosshairLines
			Get
				Return Panel.ShowCrosshairLines
			End Get
		End Property

		Public ReadOnly Property ChartPalete As ChartPalette Implements IPanel_Debug.ChartPalete
			Get
				Return Panel.ChartPalete
			End Get
		End Property

		Public ReadOnly Property AlwaysShowZero As Boolean Implements IPanel_Debug.AlwaysShowZero
			Get
				Return Panel.AlwaysShowZero
			End Get
		End Property

		Public ReadOnly Property GaugeMaxValue As Double Implements IPanel_Debug.GaugeMaxValue
			Get
				Return Panel.GaugeMaxValue
			End Get
		End Property

		Public ReadOnly Property GaugeMinValue As Double Implements IPanel_Debug.GaugeMinValue
			Get
				Return Panel.GaugeMinValue
			End Get
		End Property

		Public ReadOnly Property GaugeStyleType As Type Implements IPanel_Debug.GaugeStyleType
			Get
				Return Panel.GaugeStyleType
			End Get
		End Property

		Public ReadOnly Property GaugeFlipColors As Boolean Implements IPanel_Debug.GaugeFlipColors
			Get
				Return Panel.GaugeFlipColors
			End Get
		End Property

		Public ReadOnly Property MapShowScale As Boolean Implements IPanel_Debug.MapShowScale
			Get
				Return Panel.MapShowScale
			End Get
		End Property

		Public ReadOnly Property MapShowNavigationControls As Boolean Implements IPanel_Debug.MapShowNavigationControls
			Get
				Return Panel.MapShowNavigationControls
			End Get
		End Property

		Public ReadOnly Property MapShowCoordinates As Boolean Implements IPanel_Debug.MapShowCoordinates
			Get
				Return Panel.MapShowCoordinates
			End Get
		End Property

		Public ReadOnly Property MapShapeMaxValue As Double? Implements IPanel_Debug.MapShapeMaxValue
			Get
				Return Panel.MapShapeMaxValue
			End Get
		End Property

		Public ReadOnly Property MapShapeMinValue As Double? Implements IPanel_Debug.MapShapeMinValue
			Get
				Return Panel.MapShapeMinValue
			End Get
		End Property

		Public ReadOnly Property MapShapeNumSteps As Integer Implements IPanel_Debug.MapShapeNumSteps
			Get
				Return Panel.MapShapeNumSteps
			End Get
		End Property

		Public ReadOnly Property MapShapeNumColors As Integer Implements IPanel_Debug.MapShapeNumColors
			Get
				Return Panel.MapShapeNumColors
			End Get
		End Property

		Public ReadOnly Property RangeChartType As RangeChartType Implements IPanel_Debug.RangeChartType
			Get
				Return Panel.RangeChartType
			End Get
		End Property

		Public ReadOnly Property AllowPropagateFilters As Boolean Implements IPanel_Debug.AllowPropagateFilters
			Get
				Return Panel.AllowPropagateFilters
			End Get
		End Property

		Public ReadOnly Property DataInputAllowInsert As Boolean Implements IPanel_Debug.DataInputAllowInsert
			Get
				Return Panel.DataInputAllowInsert
			End Get
		End Property

		Public ReadOnly Property DataInputAllowDelete As Boolean Implements IPanel_Debug.DataInputAllowDelete
			Get
				Return Panel.DataInputAllowDelete
			End Get
		End Property

		Public ReadOnly Property DataInputBussinessActionForRows As String Implements IPanel_Debug.DataInputBussinessActionForRows
			Get
				Return Panel.DataInputBussinessActionForRows
			End Get
		End Property

		Public ReadOnly Property DataInputBussinessActionAtBeginning As String Implements IPanel_Debug.DataInputBussinessActionAtBeginning
			Get
				Return Panel.DataInputBussinessActionAtBeginning
			End Get
		End Property

		Public ReadOnly Property DataInputBussinessActionAtEnd As String Implements IPanel_Debug.DataInputBussinessActionAtEnd
			Get
				Return Panel.DataInputBussinessActionAtEnd
			End Get
		End Property

		Public ReadOnly Property AditionalFilters As List(Of String) Implements IPanel_Debug.AditionalFilters
			Get
				Return Panel.AditionalFilters
			End Get
		End Property

		Public ReadOnly Property RenreVo As String Implements IPanel_Debug.RenreVo
			Get
				Return Panel.RenreVo
			End Get
		End Property

		Public ReadOnly Property RenreVoSinGuids As String Implements IPanel_Debug.RenreVoSinGuids
			Get
				Return Panel.RenreVoSinGuids
			End Get
		End Property

		Public ReadOnly Property TieneSeleccion As Boolean Implements IPanel_Debug.TieneSeleccion
			Get
				Return Panel.TieneSeleccion
			End Get
		End Property

		Public ReadOnly Property ValoresSeleccionados As IEnumerable(Of Object) Implements IPanel_Debug.ValoresSeleccionados
			Get
				Return Panel.ValoresSeleccionados
			End Get
		End Property

		Public ReadOnly Property TimestampSeleccion As Date Implements IPanel_Debug.TimestampSeleccion
			Get
				Return Panel.TimestampSeleccion
			End Get
		End Property

		Public ReadOnly Property Caducado() As Boolean Implements IPanel_Debug.Caducado
			Get
				Return Panel.Expired
			End Get
		End Property

		Public ReadOnly Property TieneQueEjecutarse As Boolean Implements IPanel_Debug.TieneQueEjecutarse
			Get
				Return Panel.TieneQueEjecutarse
			End Get
		End Property

		Public ReadOnly Property ImpideEjecuionEnPanelesDependientes As Boolean Implements IPanel_Debug.ImpideEjecuionEnPanelesDependientes
			Get
				Return Panel.ImpideEjecuionEnPanelesDependientes
			End Get
		End Property

		''' <summary>
		''' Opposite of IsPendingForPreviousSelection: False while an affecting panel still waits
		''' for its required selection.
		''' </summary>
		Public ReadOnly Property PuedeEjecutar() As Boolean Implements IPanel_Debug.PuedeEjecutar
			Get
				Return Not Panel.IsPendingForPreviousSelection
			End Get
		End Property

		Public Sub New(p As DataPanel)
			Panel = p
		End Sub
	End Class

#End Region


#Region "Only for Debugging"

	''' <summary>
	''' Esta collección debería ser exactamente igual que la que se presenta al usuario pero a colores y en un treeview
	''' </summary>
	<SDL("PANEL DEBUG"),
		SerializationPriority(SerializationPriorities.Medium)>
	Public Interface IPanel_Debug
		''' <summary>
		''' PanelDebug implements every member listed here, so any member added to this interface
		''' needs a matching property there.
		''' </summary>
		ReadOnly Property Estado As PanelState
		ReadOnly Property Name As String
		ReadOnly Property Query1 As Common.IQuery
		ReadOnly Property Type As Common.PanelType
		ReadOnly Property LockQuery As Boolean
		ReadOnly Property ShowFilters As Boolean
		ReadOnly Property AllowMoveColumns As Boolean
		ReadOnly Property IsSelectionRequired As Boolean
		ReadOnly Property GridFormat As String
		ReadOnly Property DynamicGridFormat As String
		ReadOnly Property AllowPropagateFilters As Boolean
		ReadOnly Property AllowSorting As Boolean
		ReadOnly Property AllowFilterResult As Boolean
		ReadOnly Property TableCellMerge As Boolean
		ReadOnly Property ShowVerticalLines As Boolean
		ReadOnly Property ShowHoritzontalLines As Boolean
		ReadOnly Property ShowZebraStripes As Boolean
		ReadOnly Property ShowGroupbox As Boolean
		ReadOnly Property ShowTotals As Boolean
		ReadOnly Property ShowHeaders As Boolean
		ReadOnly Property ShowRowHeaders As Boolean
		ReadOnly Property AdjustWidth As Boolean
		ReadOnly Property ShowSearchPanel As Boolean
		ReadOnly Property AllowHorizontalNavigation As Boolean
		ReadOnly Property AllowVerticalNavigation As Boolean
		ReadOnly Property ArgumentsSwapped As Boolean
		ReadOnly Property ShowLabels As Boolean
		ReadOnly Property ShowLegend As Boolean
		ReadOnly Property AnimateChart As Boolean
		ReadOnly Property ShowMarkers As Boolean
		ReadOnly Property ShowCrosshairLines As Boolean
		ReadOnly Property ChartPalete As Common.ChartPalette
		ReadOnly Property AlwaysShowZero As Boolean
		ReadOnly Property GaugeMaxValue As Double
		ReadOnly Property GaugeMinValue As Double
		ReadOnly Property GaugeStyleType As Type
		ReadOnly Property GaugeFlipColors As Boolean
		ReadOnly Property MapShowScale As Boolean
		ReadOnly Property MapShowNavigationControls As Boolean
		ReadOnly Property MapShowCoordinates As Boolean
		ReadOnly Property MapShapeMaxValue As Double?
		ReadOnly Property MapShapeMinValue As Double?
		ReadOnly Property MapShapeNumSteps As Integer
		ReadOnly Property MapShapeNumColors As Integer
		ReadOnly Property RangeChartType As Common.RangeChartType
		ReadOnly Property DataInputAllowInsert As Boolean
		ReadOnly Property DataInputAllowDelete As Boolean
		ReadOnly Property DataInputBussinessActionForRows As String
		ReadOnly Property DataInputBussinessActionAtBeginning As String
		ReadOnly Property DataInputBussinessActionAtEnd As String
		ReadOnly Property TextoError As String
		ReadOnly Property TextoAdvertencia As String
		ReadOnly Property TextoErrorTablas As String
		ReadOnly Property TieneErrorOAdvertencia() As Boolean
		ReadOnly Property ConsultaBienDefinida As Boolean
		ReadOnly Property TieneSheet As Boolean
		ReadOnly Property SheetEsVisible As Boolean
		ReadOnly Property TieneReport As Boolean
		ReadOnly Property PanelesDeLosQueDepende() As IEnumerable(Of IPanel_Debug)
		ReadOnly Property AditionalFilters As List(Of String)
		ReadOnly Property RenreVo As String
		ReadOnly Property RenreVoSinGuids As String
		ReadOnly Property TieneSeleccion As Boolean
		ReadOnly Property ValoresSeleccionados() As IEnumerable(Of Object)
		ReadOnly Property TimestampSeleccion As Date
		ReadOnly Property Caducado() As Boolean
		ReadOnly Property TieneQueEjecutarse As Boolean
		ReadOnly Property ImpideEjecuionEnPanelesDependientes As Boolean
		ReadOnly Property PuedeEjecutar() As Boolean
	End Interface


#End Region

End Class
