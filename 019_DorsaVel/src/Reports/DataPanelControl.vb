Imports System.IO
Imports System.Text
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports ValmeZo
Imports DevExpress.Xpf.Grid

Namespace Reports

    ''' <summary>
    ''' Shows one data panel (its DataContext is the panel's PanelViewModel): a chart view for chart
    ''' panels, a grid for the others. The program gives the views as DataTemplates in the resources
    ''' around the control, keyed "ChartPanelView" and "TablePanelView"; without one a plain grid of
    ''' the panel's data is shown. The view is rebuilt when the panel type or its query changes.
    ''' </summary>
    Public Class DataPanelControl
        Inherits ContentControl

        Public Const ChartViewKey As String = "ChartPanelView"
        Public Const TableViewKey As String = "TablePanelView"

        Public Event CurrentViewChanged As EventHandler

        Private WithEvents ViewModel As PanelViewModel
        Private _CurrentView As FrameworkElement
        Private CurrentViewKey As String

        Public Sub New()
            AddHandler DataContextChanged, Sub() SetViewModel(TryCast(DataContext, PanelViewModel))
        End Sub

        Public ReadOnly Property CurrentView As FrameworkElement
            Get
                Return _CurrentView
            End Get
        End Property

        Private ReadOnly Property Panel As DataPanel
            Get
                Return ViewModel?.Panel
            End Get
        End Property

        Private Sub SetViewModel(vm As PanelViewModel)
            ViewModel = vm
            BuildView()
        End Sub

        Private Sub OnViewModelPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles ViewModel.PropertyChanged
            If e.PropertyName = NameOf(PanelViewModel.PanelType) Then BuildView()
        End Sub

        Private Sub OnPanelUpdated(sender As Object, e As EventArgs) Handles ViewModel.PanelUpdated
            TryCast(_CurrentView, IPanelContentView)?.Actualizar()
        End Sub

        Private Sub BuildView()
            If Panel Is Nothing Then
                SetCurrentView(Nothing, Nothing)
                Return
            End If
            Dim key = If(Panel.Type.EsGrafico, ChartViewKey, TableViewKey)
            If key = CurrentViewKey AndAlso _CurrentView IsNot Nothing Then Return
            Dim template = TryCast(TryFindResource(key), DataTemplate)
            Dim view As FrameworkElement
            If template IsNot Nothing Then
                view = TryCast(template.LoadContent(), FrameworkElement)
            Else
                view = New GridControl With {.AutoGenerateColumns = AutoGenerateColumnsMode.AddNew}
                view.SetBinding(DataControlBase.ItemsSourceProperty, New Binding("Panel.DataTableActivo"))
            End If
            SetCurrentView(view, key)
        End Sub

        Private Sub SetCurrentView(view As FrameworkElement, key As String)
            _CurrentView = view
            CurrentViewKey = key
            Content = view
            RestoreLayout()
            RaiseEvent CurrentViewChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The grid layout is kept in the panel (DataPanel.GridFormat), so it is saved with the dashboard.</summary>
        Public Sub SaveLayout()
            Dim grid = TryCast(_CurrentView, GridControl)
            If grid Is Nothing OrElse Panel Is Nothing Then Return
            Using ms As New MemoryStream
                grid.SaveLayoutToStream(ms)
                Panel.GridFormat = Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Sub

        Public Sub RestoreLayout()
            Dim grid = TryCast(_CurrentView, GridControl)
            If grid Is Nothing OrElse Panel Is Nothing OrElse String.IsNullOrEmpty(Panel.GridFormat) Then Return
            Using ms As New MemoryStream(Encoding.UTF8.GetBytes(Panel.GridFormat))
                grid.RestoreLayoutFromStream(ms)
            End Using
        End Sub

        ''' <summary>
        ''' Copies the panel's rows to the clipboard as tab-separated text with a header line: through
        ''' the grid's helper for a grid, else the selected rows (all when none is selected or all
        ''' are asked).
        ''' </summary>
        Public Sub Copy(e As CopyEventArgs)
            Dim helper = TryCast(TryCast(_CurrentView, GridControl)?.View, TableViewExtendido)?.Helper
            If helper IsNot Nothing Then
                helper.Copy(e.CopyType)
                Return
            End If
            Dim dt = Panel?.DataTableActivo
            If dt Is Nothing Then Return
            Dim rows As IEnumerable(Of DataRow) = dt.Rows.Cast(Of DataRow)()
            If e.CopyType = CopyTypes.Selection AndAlso Panel.TieneSeleccion Then
                rows = Panel.RowsSeleccionadas
            End If
            Dim sb As New StringBuilder
            sb.AppendLine(String.Join(vbTab, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.Caption)))
            For Each r In rows
                sb.AppendLine(String.Join(vbTab, r.ItemArray.Select(Function(v) If(v Is DBNull.Value, "", Convert.ToString(v)))))
            Next
            SystemClipboard.Copy(sb.ToString())
        End Sub

        Public Sub ClearSelection()
            TryCast(_CurrentView, IControlConSeleccion)?.ClearSelection()
            If Panel IsNot Nothing AndAlso Panel.TieneSeleccion Then
                Panel.RowsSeleccionadas = Nothing
                ViewModel.RaiseSelectionChanged()
            End If
        End Sub

        Public Sub ClearResources()
            Content = Nothing
            _CurrentView = Nothing
            CurrentViewKey = Nothing
            ViewModel = Nothing
        End Sub

#Region "Drop areas"
        ''' <summary>A business item (not a folder) can open a new drill item of the panel.</summary>
        Public Function CanDropToDrillItemsArea(obj As Object) As Boolean
            Return Panel IsNot Nothing AndAlso Panel.AllowChangesOnQuery AndAlso
                TypeOf obj Is ICommonBusinessItem AndAlso Not CType(obj, ICommonBusinessItem).EsCarpeta
        End Function

        ''' <summary>Filtered objects, predicates and business items (not folders) filter the panel.</summary>
        Public Function CanDropToPredicatesArea(obj As Object) As Boolean
            If Panel Is Nothing OrElse Not Panel.AllowChangesOnQuery Then Return False
            Return TypeOf obj Is ObjetoFiltrado OrElse TypeOf obj Is PredicateBase OrElse
                (TypeOf obj Is ICommonBusinessItem AndAlso Not CType(obj, ICommonBusinessItem).EsCarpeta)
        End Function

        Public Sub HighlightDrillItemsContainer()
            Highlight(Brushes.Orange)
        End Sub

        Public Sub HighlightPredicatesContainer()
            Highlight(Brushes.LightBlue)
        End Sub

        Public Sub UnhighlightAll()
            BorderThickness = New Thickness(0)
            BorderBrush = Nothing
        End Sub

        Private Sub Highlight(brush As Brush)
            BorderBrush = brush
            BorderThickness = New Thickness(2)
        End Sub
#End Region

    End Class

End Namespace
