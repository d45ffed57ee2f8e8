' A properties dialog that edits a ChartAction's query, series, axes and appearance on a working
' copy. Callers go through Show, which builds the panel and returns the result of
' VentanaBase.MostrarVentana. The private constructor copies the action's series into an
' observable list, loads the other model properties through EstablecerViewModel and fills in any
' axis the action lacks. Commands edit the query and add or remove series, and setting Query
' refreshes the column list. GuardarCambios writes the series back, plus the secondary axis that
' fits the chart's orientation, and then runs the base save.
Imports Sydadex
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports DorsaVel.Reports
Imports DevExpress.Xpf.Ribbon
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Sydadex.Etl.View
    Public Class PanelChartActionProperties : Inherits PanelBase : Implements ISortableListControl(Of ChartSerieElement)
        ''' <summary>
        ''' Pairs each subtype with its SerieType text as Group, so the list view built in the
        ''' constructor can group subtypes by serie type through a PropertyGroupDescription on
        ''' "Group".
        ''' </summary>
        Public Class ChartSerieSubtypeWithGroup
            Public ReadOnly Property Group As String
            Public ReadOnly Property Type As ChartSerieSubtype

            Public Sub New(subType As ChartSerieSubtype)
                _Type = subType
                _Group = subType.SerieType.ToString
            End Sub
        End Class

#Region "Properties"
        Private _SelectedView As PanelChartActionPropertiesView
        Public Property SelectedView As PanelChartActionPropertiesView
            Get
                Return _SelectedView
            End Get
            Set(value As PanelChartActionPropertiesView)
                ' The check uses the old value, so the secondary-axis flags are re-announced
                ' whenever the user leaves the Series view, where series edits may have changed
                ' which secondary axis applies.
                If _SelectedView = PanelChartActionPropertiesView.Series Then
                    ViewModelClon.NotifyPropertyChanged(NameOf(ExistsSecondaryXAxisSerie))
                    ViewModelClon.NotifyPropertyChanged(NameOf(ExistsSecondaryYAxisSerie))
                End If
                _SelectedView = value
            End Set
        End Property

        Private _SelectedAppearanceView As PanelChartActionPropertiesAppearanceView
        Public Property SelectedAppearanceView As PanelChartActionPropertiesAppearanceView
            Get
                Return _SelectedAppearanceView
            End Get
            Set(value As PanelChartActionPropertiesAppearanceView)
                _SelectedAppearanceView = value
            End Set
        End Property

        Private _Query As IQueryStatement
        <ModelProperty> Public Property Query As IQueryStatement
            Get
                Return _Query
            End Get
            Set(value As IQueryStatement)
                _Query = value

                RefreshCurrentColumns()
            End Set
        End Property
        <ModelProperty> Public Property Header As ChartHeaderElement
        <ModelProperty> Public Property Legend As ChartLegendElement
        <ModelProperty> Public Property XAxis As ChartXAxisElement
        <ModelProperty> Public Property YAxis As ChartYAxisElement
        <ModelProperty> Public Property XSecondaryAxis As ChartXAxisElement
        <ModelProperty> Public Property YSecondaryAxis As ChartYAxisElement
        <ModelProperty> Public Property Argument As ChartArgumentElement
        Private _Series As ObservableCollection(Of ChartSerieElement)
        ''' <summary>
        ''' Backing list for the series editor and for ISortableListControl. It is a new collection,
        ''' so edits reach the action only when GuardarCambios assigns it back.
        ''' </summary>
        Public Property DataTarget As ObservableCollection(Of ChartSerieElement) Implements ISortableListControl(Of ChartSerieElement).DataTarget
            Get
                Return _Series
            End Get
            Set(value As ObservableCollection(Of ChartSerieElement))
                _Series = value
            End Set
        End Property
        Private _SelectedSerie As ChartSerieElement
        Public Property SelectedSerie As ChartSerieElement
            Get
                Return _SelectedSerie
            End Get
            Set(value As ChartSerieElement)
                _SelectedSerie = value
            End Set
        End Property

#Region "Others"
        Private _AvailableSeriesTypes As ListCollectionView
        ReadOnly Property AvailableSeriesTypes As ListCollectionView
            Get
                Return _AvailableSeriesTypes
            End Get
        End Property

        ''' <summary>
        ''' Any exception while reading the text, including one from a missing Query, is returned as
        ''' its message, so the bound display shows the error instead of throwing. EditQuery passes
        ''' this same text on to its editors.
        ''' </summary>
        ReadOnly Property QueryRenreVo As String
            Get
                Try
                    Return Query.RenreVo
                Catch ex As Exception
                    Return ex.Message
                End Try
            End Get
        End Property

        Private _CurrentColumns As IEnumerable(Of String)
        ReadOnly Property CurrentColumns As IEnumerable(Of String)
            Get
                Return _CurrentColumns
            End Get
        End Property

        ''' <summary>
        ''' Text form of Argument.Value. Setting converts it with TryToExpression, and a Nothing
        ''' string clears the value.
        ''' </summary>
        Property ArgumentStringValue As String
            Get
                Return Argument.Value?.RenreVo
            End Get
            Set(value As String)
                Argument.Value = value?.TryToExpression
            End Set
        End Property

        ''' <summary>
        ''' Same conversion for the selected serie. With no selection the getter returns Nothing and
        ''' the setter ignores the input.
        ''' </summary>
        Property SelectedSerieStringValue As String
            Get
                Return SelectedSerie?.Value?.RenreVo
            End Get
            Set(value As String)
                If SelectedSerie IsNot Nothing Then SelectedSerie.Value = value?.TryToExpression
            End Set
        End Property

        ''' <summary>
        ''' Orientation decides which secondary axis applies, so at most one of these two flags is
        ''' true. Example: one horizontal serie plus one serie with SecondaryAxis set gives
        ''' IsHorizontal True, so the X flag is True and the Y flag is False.
        ''' </summary>
        ReadOnly Property ExistsSecondaryYAxisSerie As Boolean
            Get
                Return Not IsHorizontal AndAlso DataTarget.Any(Function(serie As ChartSerieElement) serie.SecondaryAxis)
            End Get
        End Property


        ReadOnly Property ExistsSecondaryXAxisSerie As Boolean
            Get
                Return IsHorizontal AndAlso DataTarget.Any(Function(serie As ChartSerieElement) serie.SecondaryAxis)
            End Get
        End Property
        ''' <summary>
        ''' One serie with a horizontal type makes the whole chart horizontal. An empty list gives
        ''' False.
        ''' </summary>
        ReadOnly Property IsHorizontal As Boolean
            Get
                Return DataTarget.Any(Function(serie As ChartSerieElement) serie.Type.IsHoritontal)
            End Get
        End Property

        Private _Project As Proyecto
        ReadOnly Property Project As Proyecto
            Get
                Return _Project
            End Get
        End Property
#End Region


#End Region

#Region "Constructor"
        Private ReadOnly Action As ChartAction
        ''' <summary>
        ''' The axis fallbacks run after EstablecerViewModel, so they only replace axes the action
        ''' does not have. NotifySomePropertiesMightHaveChanged then refreshes the bindings.
        ''' </summary>
        Private Sub New(chartAction As ChartAction, project As Proyecto)
            MyBase.New(Literals.Properties)

            InitializeComponent()

            _Project = project
            Action = chartAction
            StartSize = New Size(MinWidth, MinHeight)

            ' EmptyIfNull lets an action with no series list open with an empty editor.
            DataTarget = New ObservableCollection(Of ChartSerieElement)(chartAction.Series.EmptyIfNull)

            SelectedSerie = DataTarget.FirstOrDefault

            ' Every ChartSerieSubtype value is offered, wrapped so it can be grouped by its serie
            ' type.
            Dim AvailableSubTypes = CType(GetType(ChartSerieSubtype).GetEnumValues, IEnumerable).ToList(Of ChartSerieSubtype)
            _AvailableSeriesTypes = New ListCollectionView(
                AvailableSubTypes.
                    Select(Function(subtype As ChartSerieSubtype) New ChartSerieSubtypeWithGroup(subtype)).
                    ToList
            )

            AvailableSeriesTypes.GroupDescriptions.Add(New PropertyGroupDescription("Group"))

            EstablecerViewModel(chartAction, False)
            If chartAction.XAxis Is Nothing Then XAxis = New ChartXAxisElement
            If chartAction.YAxis Is Nothing Then YAxis = New ChartYAxisElement
            If chartAction.XSecondaryAxis Is Nothing Then XSecondaryAxis = New ChartXAxisElement
            If chartAction.YSecondaryAxis Is Nothing Then YSecondaryAxis = New ChartYAxisElement

            Me.NotifySomePropertiesMightHaveChanged

            ' Connects the sortable-list helper to PART_ListViewSeries. The helper works on
            ' DataTarget through ISortableListControl.
            Dim dndListBanks = New SortableListHelper(Of ChartSerieElement)(Me, PART_ListViewSeries)
        End Sub
#End Region

#Region "Commands"
        Private _EditQueryCommand As Comando = New Comando(AddressOf EditQuery)
        Public ReadOnly Property EditQueryCommand As Comando
            Get
                Return _EditQueryCommand
            End Get
        End Property

        ''' <summary>
        ''' Looks up a project catalog whose name matches Query.CatalogName using EsEquivalente. If
        ''' one is found, the query is rebuilt on that catalog and edited in PanelQueryProperties.
        ''' If not, the raw text is edited in PanelEditorRenreVo with query validation. A rejected
        ''' dialog leaves Query unchanged. Either accepted path assigns through the Query setter, so
        ''' CurrentColumns is refreshed.
        ''' </summary>
        Private Sub EditQuery()
            Dim queryCatalogName = Query.CatalogName
            Dim queryCatalog = Project.Catalogs.FirstOrDefault(Function(catalog As ICommonCatalog) catalog.Name.EsEquivalente(queryCatalogName))

            If queryCatalog IsNot Nothing Then
                'Edición por objeto query

                'Inicializamos la consulta y la asignamos
                'a la consulta que tiene este panel
                Dim editedQuery = New Query(queryCatalog, QueryRenreVo)

                'Inicializamos el panel para edición de consulta
                Dim options = New PanelQueryPropertiesOptions(editedQuery)
                Dim panel = New PanelQueryProperties(options)

                'Así mostramos la ventana y según sea la respuesta, asignamos la consulta editada
                If VentanaBase.MostrarVentana(panel) Then
                    Me.Query = panel.Query.RenreVoWithoutUnnecessaryGuids.ToInstruction
                End If
            Else
                'Edición e instruccion genérica del query

                Dim result = PanelEditorRenreVo.Show(New PanelEditorRenreVoOptions With {.RenreVo = Me.QueryRenreVo, .ValidateCodeType = RenreVoValidationType.Query}, Project.CreateEngineContext)

                If result.IsAccepted Then
                    Me.Query = result.Value.ToInstruction
                End If
            End If
        End Sub

        Private _NewSerieCommand As Comando = New Comando(AddressOf AddNewSerie)
        Public ReadOnly Property NewSerieCommand As Comando
            Get
                Return _NewSerieCommand
            End Get
        End Property

        ''' <summary>
        ''' The new serie is appended at the end and selected, so the editor shows it at once.
        ''' </summary>
        Private Sub AddNewSerie()
            Dim serie As New ChartSerieElement With {.Name = Literals.NewSerie}
            DataTarget.Add(serie)
            SelectedSerie = serie
        End Sub

        Private _DeleteSerieCommand As Comando = New Comando(AddressOf DeleteSerie)
        Public ReadOnly Property DeleteSerieCommand As Comando
            Get
                Return _DeleteSerieCommand
            End Get
        End Property

        ''' <summary>
        ''' Selection moves to the serie that took the removed one's position, or to the last serie
        ''' if the removed one was last. Example: removing index 2 of three leaves a count of 2, and
        ''' 2 is not less than 2, so the serie at index 1 is selected. Removing the only serie
        ''' selects Nothing.
        ''' </summary>
        Private Sub DeleteSerie(serie As ChartSerieElement)
            If serie Is Nothing Then Return
            Dim index = DataTarget.IndexOf(serie)
            DataTarget.Remove(serie)

            'Ahora asignamos el seleccionado a la siguiente, si existe
            If index < DataTarget.Count Then
                SelectedSerie = DataTarget(index)
            Else
                SelectedSerie = DataTarget.LastOrDefault
            End If
        End Sub
#End Region

        Private Sub RefreshCurrentColumns()
            ' Only ISydadexConsulta queries expose columns. For any other query the previous list
            ' stays.
            If TypeOf Query Is ISydadexConsulta Then
                ' Column names are taken from the column aliases, in query order.
                _CurrentColumns = Query.Cast(Of ISydadexConsulta).Columns.Select(Function(col As ISydadexColumn) col.Alias).ToList
            End If
        End Sub

        ''' <summary>
        ''' Series are written first, and the flags are then computed from DataTarget. If no serie
        ''' uses a secondary axis, both of the action's secondary axes are left as they were.
        ''' Otherwise the axis for the other orientation is cleared.
        ''' </summary>
        Public Overrides Function GuardarCambios() As Boolean
            Action.Series = DataTarget.ToList

            If ExistsSecondaryXAxisSerie Then
                Action.XSecondaryAxis = XSecondaryAxis
                Action.YSecondaryAxis = Nothing
            ElseIf ExistsSecondaryYAxisSerie Then
                Action.YSecondaryAxis = YSecondaryAxis
                Action.XSecondaryAxis = Nothing
            End If

            Return MyBase.GuardarCambios()
        End Function

        ''' <summary>
        ''' The dialog's result is returned as given, and the action is changed only through
        ''' GuardarCambios.
        ''' </summary>
        Public Shared Function Show(chartAction As ChartAction, project As Proyecto) As Boolean
            Return VentanaBase.MostrarVentana(New PanelChartActionProperties(chartAction, project))
        End Function

    End Class

    ''' <summary>
    ''' Values for SelectedView. Leaving Series triggers the secondary-axis notifications.
    ''' </summary>
    Public Enum PanelChartActionPropertiesView
        Query
        Series
        Appearance
    End Enum
    ''' <summary>
    ''' Values for SelectedAppearanceView. Their display text comes from the matching Literals
    ''' entries.
    ''' </summary>
    Public Enum PanelChartActionPropertiesAppearanceView
        <Description(GetType(Literals), NameOf(Literals.Header))> Header
        <Description(GetType(Literals), NameOf(Literals.Legend))> Legend
        <Description(GetType(Literals), NameOf(Literals.Argument))> Argument
    End Enum
End Namespace
