' Shows an ETL report's DataTable as a task hierarchy in a templated GanttControl, mapping the
' name, start, finish, id and parent-id columns from the report's GanttEtlOptions. Property
' changes set NeedToUpdate and call BuildChart, which runs CheckBuildProperties and binds the
' data. BuildChart then queues OnGanttRendered on the dispatcher to fit the timeline to the width
' once layout has happened. Rows with a value in the optional error column are painted red by a
' CustomRowAppearance handler. That handler is attached and detached with the control's load cycle
' and guarded by IsViewSubscribedToEvents. Configuration problems surface in the read-only
' ErrorMessage rather than as exceptions.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DevExpress.Mvvm
Imports DevExpress.Xpf.Core.ConditionalFormatting
Imports DevExpress.Xpf.Gantt
Imports DevExpress.Xpf.Gantt.Native
Imports DevExpress.Xpf.Grid

Namespace Sydadex.Etl.View

  Public Class EtlReportGanttControl
    Inherits Control

    ''' <summary>
    ''' A new report may bring a different ErrorColumn, so view event subscription is attempted
    ''' before rebuilding.
    ''' </summary>
    Public Shared ReadOnly EtlReportProperty As DependencyProperty = DependencyProperty.Register(NameOf(EtlReport), GetType(EtlReport), GetType(EtlReportGanttControl), New FrameworkPropertyMetadata(AddressOf OnEtlReportPropertyChanged))
    Public Property EtlReport As EtlReport
      Get
        Return GetValue(EtlReportProperty)
      End Get
      Set(value As EtlReport)
        SetValue(EtlReportProperty, value)
      End Set
    End Property

    Private Shared Sub OnEtlReportPropertyChanged(erc As EtlReportGanttControl, e As DependencyPropertyChangedEventArgs)
      erc.NeedToUpdate = True
      ' Attaches the row appearance handler only when the new options name an error column and the
      ' view exists; a handler already attached is kept.
      erc.SubscribeViewEvents()
      'No hace falta suscribirnos al evento PropertyChanged del visualizeador, porque solo cambiará
      'la visualizeación izquierda/derecha 
      erc.BuildChart()
    End Sub

    ''' <summary>
    ''' Rows become the Gantt items; each must have non-null start and finish dates, which
    ''' CheckBuildProperties enforces by scanning the table.
    ''' </summary>
    Public Shared ReadOnly DataTableProperty As DependencyProperty = DependencyProperty.Register(NameOf(DataTable), GetType(DataTable), GetType(EtlReportGanttControl), New FrameworkPropertyMetadata(AddressOf OnDataTablePropertyChanged))
    Public Property DataTable As DataTable
      Get
        Return GetValue(DataTableProperty)
      End Get
      Set(value As DataTable)
        SetValue(DataTableProperty, value)
      End Set
    End Property

    Private Shared Sub OnDataTablePropertyChanged(erc As EtlReportGanttControl, e As DependencyPropertyChangedEventArgs)
      erc.NeedToUpdate = True
      erc.BuildChart()
    End Sub

    Public Shared ReadOnly ShowErrorProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowError), GetType(Boolean), GetType(EtlReportGanttControl))
    Public Property ShowError As Boolean
      Get
        Return GetValue(ShowErrorProperty)
      End Get
      Set(value As Boolean)
        SetValue(ShowErrorProperty, value)
      End Set
    End Property

    ''' <summary>
    ''' Written only by this control through the private key; Nothing after a successful validation
    ''' and build.
    ''' </summary>
    Private Shared ReadOnly ErrorMessagePropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly(NameOf(ErrorMessage), GetType(String), GetType(EtlReportGanttControl), New FrameworkPropertyMetadata(Nothing))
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
    ''' Loads the theme dictionary once per type and uses the entry keyed by this control's type as
    ''' its default Template.
    ''' </summary>
    Shared Sub New()
      Dim templates As New ResourceDictionary With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/EtlReportGanttControlTemplate.xaml", UriKind.Absolute)}
      Control.TemplateProperty.OverrideMetadata(GetType(EtlReportGanttControl), New FrameworkPropertyMetadata(templates(GetType(EtlReportGanttControl))))
    End Sub

    ''' <summary>
    ''' Order matters: the Gantt part must be found before SubscribeViewEvents can reach its view
    ''' and before BuildChart can bind data; changes flagged before the template arrived are applied
    ''' now.
    ''' </summary>
    Public Overrides Sub OnApplyTemplate()
      MyBase.OnApplyTemplate()
      Gantt = DorsaVel.Controls.ExtensionesDeControl.FindTemplateElement(Of GanttControl)(Me, "PART_GanttControl")
      SubscribeViewEvents()
      BuildChart()
    End Sub

    Private Gantt As GanttControl

    ''' <summary>
    ''' Set by property changes and cleared after each build attempt; BuildChart does nothing while
    ''' it is False.
    ''' </summary>
    Private NeedToUpdate As Boolean

    Public Sub BuildChart()
      If NeedToUpdate Then
        ' Leaves the flag set so OnApplyTemplate builds once the part exists.
        If Gantt Is Nothing Then Exit Sub
        CheckBuildProperties()

        Try
          Gantt.BeginInit()
          Gantt.ItemsSource = Nothing
          ' On a validation error the Gantt is left unbound and the message is shown instead.
          If Not ErrorMessage.IsNullOrEmpty Then Exit Try

          With Gantt.View
            ' Column names from the options map directly onto the view; IdColumn and
            ' ParentIdColumn may be blank, and when they are set they define the task tree.
            .NameMapping = GanttOptions.NameColumn
            .StartDateMapping = GanttOptions.StartDateColumn
            .FinishDateMapping = GanttOptions.EndDateColumn
            .KeyFieldName = GanttOptions.IdColumn
            .ParentFieldName = GanttOptions.ParentIdColumn
            Gantt.ItemsSource = DataTable
          End With
        Catch ex As Exception
          ' Exception messages are stored in ErrorMessage instead of propagating.
          ex.ExcepcionSilenciosa
          Me.ErrorMessage = ex.Message
        Finally
          Gantt.EndInit()
          ' Queued at Render priority so fitting and scrolling run after the bound data has been
          ' laid out. It is scheduled even on error, and OnGanttRendered then checks ErrorMessage
          ' and does nothing.
          Dispatcher.BeginInvoke(Sub() OnGanttRendered(), System.Windows.Threading.DispatcherPriority.Render)
        End Try

        NeedToUpdate = False
      End If
    End Sub

    ''' <summary>
    ''' With a margin of 100, the data is fitted to the width leaving 100 pixels, then the
    ''' horizontal scroll bar is advanced by 90 pixels.
    ''' </summary>
    Private Sub OnGanttRendered()
      If ErrorMessage.IsNullOrEmpty Then
        With Gantt.View
          Dim margen As Int32 = 100
          .FitDataToWidth(margen)
          'Aumentamos el scroll horizontal para que apenas se vean los números de zoom
          Me.IncreaseHorizontallScroll(margen - 10)
          ' If the fitted zoom lies below the allowed range, the range start is lowered to the
          ' current zoom so the fitted zoom stays inside it.
          If .Zoom < .ZoomRange.Start Then .ZoomRange = New TimeSpanRange(.Zoom, .ZoomRange.End)
        End With
      End If
    End Sub

    ''' <summary>
    ''' Takes the first ScrollBar inside the first GanttScrollBarContainer in the view's visual
    ''' tree, so it needs the view to be rendered; OnGanttRendered's dispatcher priority provides
    ''' that.
    ''' </summary>
    Private Sub IncreaseHorizontallScroll(pixels As Double)
      Dim barraScroll As ScrollBar = Gantt.View.VisualTreeDescendants(Of GanttScrollBarContainer).First.VisualTreeDescendants(Of ScrollBar).First
      barraScroll.Value += pixels
    End Sub


    ''' <summary>
    ''' TryCast returns Nothing when there is no report, no options, or options of another type;
    ''' callers that need a value rely on CheckBuildProperties having passed.
    ''' </summary>
    Public Function GanttOptions() As GanttEtlOptions
      Return TryCast(EtlReport?.VisualizationOptions, GanttEtlOptions)
    End Function

    ''' <summary>
    ''' Checks run in order and only the first failure is kept: options present and of type
    ''' GanttEtlOptions, a data table, then name, start and end columns each named and present. Id,
    ''' parent-id and error columns are optional but must exist when named, and finally no row may
    ''' lack a date. For example, an EndDateColumn of "Finish" missing from the table gives the
    ''' column-not-found message with "Finish". Passing every check resets ErrorMessage to Nothing.
    ''' </summary>
    Private Sub CheckBuildProperties()
      Dim newErrorMessage As String = Nothing
      If EtlReport?.VisualizationOptions Is Nothing Then
        newErrorMessage = Literals.TheReportVisualizationOptionsHasNotBeenSpecified
      ElseIf TypeOf EtlReport.VisualizationOptions IsNot GanttEtlOptions Then
        newErrorMessage = String.Format(Literals.ReportOptionsOfTypeParameterBetweenQuotesWasExpectedButGotOptionsOfTypeParameterBetweenQuotes, NameOf(GanttEtlOptions), EtlReport.VisualizationOptions.GetType.Name)
      ElseIf DataTable Is Nothing Then
        newErrorMessage = Literals.ThereIsNotEnoughDataToRepresentAChart
      Else
        Dim options As GanttEtlOptions = EtlReport.VisualizationOptions
        If options.NameColumn.IsNullOrEmpty Then
          newErrorMessage = String.Format(Literals.YouMustSpecifyTheParameterColumnForTheChart, Literals.Name.ToLowerInvariant)
        ElseIf Not DataTable.ContainsColumn(options.NameColumn) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.NameColumn)
        ElseIf options.StartDateColumn.IsNullOrEmpty Then
          newErrorMessage = String.Format(Literals.YouMustSpecifyTheParameterColumnForTheChart, Literals.StartDate.ToLowerInvariant)
        ElseIf Not DataTable.ContainsColumn(options.StartDateColumn) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.StartDateColumn)
        ElseIf options.EndDateColumn.IsNullOrEmpty Then
          newErrorMessage = String.Format(Literals.YouMustSpecifyTheParameterColumnForTheChart, Literals.EndDate.ToLowerInvariant)
        ElseIf Not DataTable.ContainsColumn(options.EndDateColumn) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.EndDateColumn)
        ElseIf options.IdColumn.IsNotNullOrEmpty() AndAlso Not DataTable.ContainsColumn(options.IdColumn) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.IdColumn)
        ElseIf options.ParentIdColumn.IsNotNullOrEmpty() AndAlso Not DataTable.ContainsColumn(options.ParentIdColumn) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.ParentIdColumn)
        ElseIf options.ErrorColumn.IsNotNullOrEmpty() AndAlso Not DataTable.ContainsColumn(options.ErrorColumn) Then
          newErrorMessage = String.Format(Literals.TheColumnParameterIsNotFoundTheQuery, options.ErrorColumn)
        ElseIf ExistsNullDates() Then
          newErrorMessage = Literals.CannotDisplayTheResultBecauseSomeRecordWasFoundWithoutADate
        End If
      End If
      ErrorMessage = newErrorMessage
    End Sub

    ''' <summary>
    ''' Returns True at the first row whose start or end date is DBNull; an empty table returns
    ''' False.
    ''' </summary>
    Private Function ExistsNullDates() As Boolean
      For Each rw As DataRow In DataTable.Rows
        If rw.IsNull(GanttOptions.StartDateColumn) OrElse rw.IsNull(GanttOptions.EndDateColumn) Then Return True
      Next
      Return False
    End Function

    ''' <summary>
    ''' Only the Foreground property is overridden; a row whose error column holds any non-null
    ''' value gets red text. The row handle is used directly as an index into DataTable.Rows.
    ''' </summary>
    Private Sub OnCustomRowAppearance(sender As Object, e As CustomRowAppearanceEventArgs)
      If DataTable IsNot Nothing AndAlso e.Property.Name = "Foreground" AndAlso GanttOptions.ErrorColumn.IsNotNullOrEmpty() AndAlso Not DataTable.Rows(e.RowHandle).IsNull(GanttOptions.ErrorColumn) Then
        e.Result = Brushes.Red
        e.Handled = True
      End If
    End Sub


    ''' <summary>
    ''' Prevents attaching the same handler twice, since subscription is attempted on report change,
    ''' on template application and on every Loaded event.
    ''' </summary>
    Private IsViewSubscribedToEvents As Boolean

    Private Sub SubscribeViewEvents()
      If Not IsViewSubscribedToEvents AndAlso Gantt?.View IsNot Nothing Then
        ' When GanttOptions is Nothing the null-propagated result is Nothing, so the condition
        ' fails and no handler is attached.
        If Not GanttOptions?.ErrorColumn.IsNullOrEmpty() Then
          AddHandler Gantt.View.CustomRowAppearance, AddressOf OnCustomRowAppearance
          IsViewSubscribedToEvents = True
        End If
      End If
    End Sub

    Private Sub UnsubscribeViewEvents()
      If IsViewSubscribedToEvents Then
        ' Paired with OnLoaded: an unloaded control detaches its handler, and the next Loaded
        ' reattaches it.
        RemoveHandler Gantt.View.CustomRowAppearance, AddressOf OnCustomRowAppearance
        IsViewSubscribedToEvents = False
      End If
    End Sub


    Private Sub OnLoaded() Handles MyBase.Loaded
      SubscribeViewEvents()
    End Sub

    Private Sub OnUnoaded() Handles MyBase.Unloaded
      UnsubscribeViewEvents()
    End Sub

  End Class

End Namespace
