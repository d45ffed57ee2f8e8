' Renders an ETL report's DataTable as a single-series 2D chart inside a templated ChartControl,
' and reports configuration problems through the read-only ErrorMessage property instead of
' drawing. Changes to the report, the data table or the point customizations set the NeedToUpdate
' flag and call BuildChart. BuildChart validates the inputs with CheckBuildProperties and then
' rebuilds the series, titles and axes. The chart part exists only after OnApplyTemplate, so
' changes made before that are held by the flag and applied once the template is in place. Point
' colours and crosshair labels are adjusted per point through delegates supplied in
' SeriesPointCustomizations.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DevExpress.Xpf.Charts

Namespace Sydadex.Etl.View

  Public Class EtlReportChartControl
    Inherits Control

    ''' <summary>
    ''' The report supplies the visualization options (mode, dimension and indicator columns, title)
    ''' and the fallback title; a change marks the chart stale and rebuilds it.
    ''' </summary>
    Public Shared ReadOnly EtlReportProperty As DependencyProperty = DependencyProperty.Register(NameOf(EtlReport), GetType(EtlReport), GetType(EtlReportChartControl), New FrameworkPropertyMetadata(AddressOf OnEtlReportPropertyChanged))
    Public Property EtlReport As EtlReport
      Get
        Return GetValue(EtlReportProperty)
      End Get
      Set(value As EtlReport)
        SetValue(EtlReportProperty, value)
      End Set
    End Property

    Private Shared Sub OnEtlReportPropertyChanged(erc As EtlReportChartControl, e As DependencyPropertyChangedEventArgs)
      erc.NeedToUpdate = True
      'No hace falta suscribirnos al evento PropertyChanged del visualizeador, porque solo cambiará
      'la visualizeación izquierda/derecha 
      erc.BuildChart()
    End Sub

    ''' <summary>
    ''' Holds the optional colour chooser and crosshair label modifier consulted while points are
    ''' drawn; replacing it forces a rebuild so the new delegates take effect.
    ''' </summary>
    Public Shared ReadOnly SeriesPointCustomizationsProperty As DependencyProperty = DependencyProperty.Register(NameOf(SeriesPointCustomizations), GetType(EtlChartSeriesPointCustomization), GetType(EtlReportChartControl), New FrameworkPropertyMetadata(AddressOf OnSeriesPointCustomizationsPropertyChanged))
    Public Property SeriesPointCustomizations As EtlChartSeriesPointCustomization
      Get
        Return GetValue(SeriesPointCustomizationsProperty)
      End Get
      Set(value As EtlChartSeriesPointCustomization)
        SetValue(SeriesPointCustomizationsProperty, value)
      End Set
    End Property

    Private Shared Sub OnSeriesPointCustomizationsPropertyChanged(erc As EtlReportChartControl, e As DependencyPropertyChangedEventArgs)
      erc.NeedToUpdate = True
      erc.BuildChart()
    End Sub

    ''' <summary>
    ''' Rows bound as the chart's data source; its columns must include the dimension and indicator
    ''' named in the options, or CheckBuildProperties records an error.
    ''' </summary>
    Public Shared ReadOnly DataTableProperty As DependencyProperty = DependencyProperty.Register(NameOf(DataTable), GetType(DataTable), GetType(EtlReportChartControl), New FrameworkPropertyMetadata(AddressOf OnDataTablePropertyChanged))
    Public Property DataTable As DataTable
      Get
        Return GetValue(DataTableProperty)
      End Get
      Set(value As DataTable)
        SetValue(DataTableProperty, value)
      End Set
    End Property

    Private Shared Sub OnDataTablePropertyChanged(erc As EtlReportChartControl, e As DependencyPropertyChangedEventArgs)
      erc.NeedToUpdate = True
      erc.BuildChart()
    End Sub

    Public Shared ReadOnly ShowErrorProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowError), GetType(Boolean), GetType(EtlReportChartControl))
    Public Property ShowError As Boolean
      Get
        Return GetValue(ShowErrorProperty)
      End Get
      Set(value As Boolean)
        SetValue(ShowErrorProperty, value)
      End Set
    End Property

    ''' <summary>
    ''' Read-only to callers: only this control writes it, through the private key, from
    ''' CheckBuildProperties or from a failed build. Nothing means the last validation and build
    ''' succeeded.
    ''' </summary>
    Private Shared ReadOnly ErrorMessagePropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(ErrorMessage), GetType(String), GetType(EtlReportChartControl), New FrameworkPropertyMetadata(Nothing))
    Public Shared ReadOnly ErrorMessageProperty As DependencyProperty = ErrorMessagePropertyKey.DependencyProperty
    Public Property ErrorMessage As String
      Get
        Return GetValue(ErrorMessageProperty)
      End Get
      Private Set(value As String)
        SetValue(ErrorMessagePropertyKey, value)
      End Set
    End Property

    ''' <summary>
    ''' Runs once per type: loads the theme dictionary from the pack URI and makes the entry keyed
    ''' by this control's type the default Template, so instances need no style in the consuming
    ''' XAML.
    ''' </summary>
    Shared Sub New()
      Dim templates As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/EtlReportChartControlTemplate.xaml", UriKind.Absolute)}
      Control.TemplateProperty.OverrideMetadata(GetType(EtlReportChartControl), New FrameworkPropertyMetadata(templates(GetType(EtlReportChartControl))))
    End Sub

    ''' <summary>
    ''' The chart part exists only after the template is applied, so BuildChart is called here to
    ''' catch up on any changes flagged earlier while Chart was still Nothing.
    ''' </summary>
    Public Overrides Sub OnApplyTemplate()
      MyBase.OnApplyTemplate()
      Chart = DorsaVel.Controls.ExtensionesDeControl.FindTemplateElement(Of ChartControl)(Me, "PART_ChartControl")
      BuildChart()
    End Sub

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach the custom draw handlers whenever this
    ''' field is assigned.
    ''' </summary>
    Private WithEvents Chart As ChartControl

    ''' <summary>
    ''' Set by every property change and cleared only after a build attempt finishes, so repeated
    ''' BuildChart calls without changes do nothing.
    ''' </summary>
    Private NeedToUpdate As Boolean

    ''' <summary>
    ''' Can be called any number of times; it does work only while NeedToUpdate is set.
    ''' </summary>
    Public Sub BuildChart()
      If NeedToUpdate Then
        ' Leaves NeedToUpdate set so OnApplyTemplate can rebuild once the chart part exists.
        If Chart Is Nothing Then Exit Sub
        CheckBuildProperties()

        Try
          ' BeginInit/EndInit batch the series, title, axis and data source changes into one
          ' update; the Finally block runs EndInit even after Exit Try or an exception.
          Chart.BeginInit()
          Chart.Titles.Clear()
          XYDiagram.Series.Clear()
          Chart.DataSource = Nothing
          ' Validation failed: the chart stays cleared, with no series, titles or data, and the
          ' message is left for the template to show.
          If Not ErrorMessage.IsNullOrEmpty Then Exit Try

          ' Any mode other than Areas or Lines gives bars.
          Dim serie As Series
          If EtlReport.VisualizationMode = EtlReportVisualizationMode.Areas Then
            serie = New AreaSeries2D
          ElseIf EtlReport.VisualizationMode = EtlReportVisualizationMode.Lines Then
            serie = New LineSeries2D
          Else
            serie = New BarSideBySideSeries2D
          End If
          ' The casts in GraphOptions hold here because CheckBuildProperties has already confirmed
          ' the options are GraphEtlOptions and that both columns exist in the table.
          serie.ArgumentDataMember = GraphOptions.Dimension
          serie.ValueDataMember = GraphOptions.Indicator
          ' A qualitative scale treats each distinct dimension value as a category, so numeric or
          ' date values are spaced evenly instead of by magnitude.
          If GraphOptions.TreatDimensionAsString Then
            serie.ArgumentScaleType = ScaleType.Qualitative
          End If
          XYDiagram.Series.Add(serie)

          ' NullIfEmpty turns a blank title into Nothing so FirstNotNull falls back to the report
          ' name: a blank title with the name "Sales" gives "Sales"; if neither is usable, no
          ' title is added.
          Dim titleText As String = {EtlReport.VisualizationOptions.Title.NullIfEmpty(), EtlReport.Name}.FirstNotNull()
          If Not titleText.IsNullOrEmpty Then Chart.Titles.Add(New Title With {.Content = titleText, .HorizontalAlignment = HorizontalAlignment.Center})

          ' Axis titles are the bound column names passed through UndoCamelCase.
          XYDiagram.AxisX = New AxisX2D With {.Title = New AxisTitle With {.Content = serie.ArgumentDataMember.UndoCamelCase}}
          XYDiagram.AxisY = New AxisY2D With {.Title = New AxisTitle With {.Content = serie.ValueDataMember.UndoCamelCase}}
          ' The data source is attached last, after the series members and axes are configured.
          Chart.DataSource = DataTable
        Catch ex As Exception
          ' Exceptions are not rethrown: the message goes to ErrorMessage so the control shows it
          ' instead of failing.
          ex.ExcepcionSilenciosa
          Me.ErrorMessage = ex.Message
        Finally
          Chart.EndInit()
        End Try

        ' Cleared even after an error, so the same invalid inputs are not revalidated until a
        ' property changes again.
        NeedToUpdate = False
      End If
    End Sub


    ''' <summary>
    ''' Implicit conversion; callers rely on CheckBuildProperties having verified the type.
    ''' </summary>
    Private Function GraphOptions() As GraphEtlOptions
      Return EtlReport.VisualizationOptions
    End Function

    ''' <summary>
    ''' Expects the template's chart to use an XYDiagram2D; a conversion failure during a build is
    ''' caught there and reported in ErrorMessage.
    ''' </summary>
    Private Function XYDiagram() As XYDiagram2D
      Return Chart.Diagram
    End Function

    ''' <summary>
    ''' Checks run in order and only the first failure is kept: options present and of type
    ''' GraphEtlOptions, a data table, then dimension and indicator each named and present as
    ''' columns. For example, a Dimension of "Month" absent from the table yields the
    ''' column-not-found message with "Month". When every check passes, ErrorMessage is reset to
    ''' Nothing, clearing any previous error.
    ''' </summary>
    Private Sub CheckBuildProperties()
      Dim newErrorMessage As String = Nothing
      If EtlReport?.VisualizationOptions Is Nothing Then
        newErrorMessage = Literals.TheReportVisualizationOptionsHasNotBeenSpecified
      ElseIf TypeOf EtlReport.VisualizationOptions IsNot GraphEtlOptions Then
        newErrorMessage = String.Format(Literals.ReportOptionsOfTypeParameterBetweenQuotesWasExpectedButGotOptionsOfTypeParameterBetweenQuotes, NameOf(GraphEtlOptions), EtlReport.VisualizationOptions.GetType.Name)
      ElseIf DataTable Is Nothing Then
        newErrorMessage = Literals.ThereIsNotEnoughDataToRepresentAChart
      Else
        Dim options As GraphEtlOptions = EtlReport.VisualizationOptions
        If options.Dimension.IsNullOrEmpty Then
          newErrorMessage = String.Format(Literals.YouMustSpecifyTheParameterColumnForTheChart, Literals.Dimension.ToLowerInvariant)
        ElseIf Not DataTable.ContainsColumn(options.Dimension) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.Dimension)
        ElseIf options.Indicator.IsNullOrEmpty Then
          newErrorMessage = String.Format(Literals.YouMustSpecifyTheParameterColumnForTheChart, Literals.Indicator.ToLowerInvariant)
        ElseIf Not DataTable.ContainsColumn(options.Indicator) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.Indicator)
        End If
      End If
      ErrorMessage = newErrorMessage
    End Sub

    ''' <summary>
    ''' The chooser receives each point's Tag and returns a nullable colour; Nothing keeps the
    ''' series' default colour for that point.
    ''' </summary>
    Private Sub OnCustomDrawSeriesPoint(sender As Object, e As CustomDrawSeriesPointEventArgs) Handles Chart.CustomDrawSeriesPoint
      Dim SeriesPointColorChooser As EtlChartSeriesPointCustomization.SeriesPointColorChooser = SeriesPointCustomizations?.ColorChooser
      If SeriesPointColorChooser IsNot Nothing Then
        Dim pointColor = SeriesPointColorChooser(e.SeriesPoint.Tag)
        If pointColor.HasValue Then e.DrawOptions.Color = pointColor.Value
      End If
    End Sub

    ''' <summary>
    ''' Only the first label of the first crosshair group is rewritten; the modifier gets the
    ''' point's Tag and the current text and returns the replacement text.
    ''' </summary>
    Private Sub OnCustomDrawCrosshair(sender As Object, e As CustomDrawCrosshairEventArgs) Handles Chart.CustomDrawCrosshair
      Dim SeriesPointCrosshairToolTipModifier As EtlChartSeriesPointCustomization.SeriesPointCrosshairToolTipModifier = SeriesPointCustomizations?.CrosshairToolTipModifier
      If SeriesPointCrosshairToolTipModifier IsNot Nothing Then
        Dim crosshairElement As CrosshairElement = e.CrosshairElementGroups?.FirstOrDefault?.CrosshairElements?.FirstOrDefault
        Dim crosshairLabelElement As CrosshairLabelElement = crosshairElement?.LabelElement
        If crosshairLabelElement IsNot Nothing Then crosshairLabelElement.Text = SeriesPointCrosshairToolTipModifier(crosshairElement.SeriesPoint.Tag, crosshairLabelElement.Text)
      End If
    End Sub

  End Class

End Namespace
