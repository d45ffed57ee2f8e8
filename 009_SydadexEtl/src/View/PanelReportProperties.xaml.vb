' Edits a report's name, RenreVo code, visualization mode and visualization options in a dialog.
' Chart and Gantt settings are edited in two separate option objects. The constructor fills the
' one that matches the report's stored options, and saving assigns the one for the chosen mode to
' VisualizationOptions. The column aliases parsed from the code are cached whenever the user
' leaves the Definition view, and saving parses them again to check the column names picked for
' the chart or Gantt. GuardarCambios runs its checks in a fixed order, stops at the first failure
' and only then calls the base save.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
''' <summary>
''' Lógica de interacción para PanelReportProperties.xaml
''' </summary>
Partial Class PanelReportProperties
    Inherits Wpf.Paneles.PanelBase

    Property SelectedView As PanelReportPropertiesView
        Get
            Return _SelectedView
        End Get
        Set(value As PanelReportPropertiesView)

            ' Any view other than Definition re-parses the columns silently, so the option views
            ' see the current aliases. A failed parse keeps the previous list.
            If value <> PanelReportPropertiesView.Definition Then ValidateColumns(False)

            _SelectedView = value

        End Set
    End Property
    Private _SelectedView As PanelReportPropertiesView

    <Wpf.ModelProperty>
    Public Property Name As String
    <Wpf.ModelProperty>
    Public Property RenreVo As String
    <Wpf.ModelProperty>
    Public Property VisualizationMode As EtlReportVisualizationMode
    <Wpf.ModelProperty>
    Public Property VisualizationOptions As IEtlReportVisualizationOptions

    ''' <summary>
    ''' The modes drawn as a chart of a dimension and an indicator (GraphOptions).
    ''' </summary>
    Public ReadOnly Property IsGraphVisualization As Boolean
        Get
            Return Me.VisualizationMode.IsIn(EtlReportVisualizationMode.Bars, EtlReportVisualizationMode.Areas, EtlReportVisualizationMode.Lines)
        End Get
    End Property

    Public ReadOnly Property CurrentColumns As IEnumerable(Of String)
        Get
            Return _CurrentColumns
        End Get
    End Property
    ''' <summary>
    ''' The list stays Nothing until the first successful parse.
    ''' </summary>
    Private _CurrentColumns As IEnumerable(Of String)


    ''' <summary>
    ''' Both option objects exist from the start, so the user can switch modes without losing either
    ''' set of settings.
    ''' </summary>
    Public Property GanttOptions As New GanttEtlOptions
    Public Property GraphOptions As New GraphEtlOptions
    Private ReadOnly Report As EtlReport
    Private ReadOnly Project As Proyecto
    Public Sub New(report As EtlReport, project As Proyecto)
        MyBase.New(Common.Language.Literals.Report)
        InitializeComponent()
        Me.Project = project
        Me.Report = report

        If TypeOf Me.Report.VisualizationOptions Is GraphEtlOptions Then

            ' The dialog edits the value returned by SydadexClone instead of the report's stored
            ' options object.
            GraphOptions = Me.Report.VisualizationOptions.SydadexClone

        ElseIf TypeOf Me.Report.VisualizationOptions Is GanttEtlOptions Then

            GanttOptions = Me.Report.VisualizationOptions.SydadexClone

        End If

        MyBase.StartSize = New Size(MyBase.MinWidth, 475)
        MyBase.AcceptIconVisible = False
        MyBase.EstablecerViewModel(report, False)
    End Sub

    Private _EditRenreVoCommand As New Comando(
      AddressOf EditRenreVo)

    Public ReadOnly Property EditRenreVoCommand As Comando
        Get
            Return Me._EditRenreVoCommand
        End Get
    End Property

    Private Sub EditRenreVo()

        ' The editor validates the code as a Sentence, the same type GuardarCambios checks before
        ' saving.
        Dim options = New Wpf.Paneles.PanelEditorRenreVoOptions With {.RenreVo = Me.RenreVo, .ValidateCodeType = Common.RenreVoValidationType.Sentence}
        Dim result = Wpf.Paneles.PanelEditorRenreVo.Show(options, Project.CreateEngineContext)

        ' Cancelling the editor leaves RenreVo unchanged.
        If result.IsAccepted Then
            Me.RenreVo = result.Value
        End If

    End Sub

    Private Function ValidateColumns(showError As Boolean) As Boolean

        Try
            Dim sydadexConsulta = Me.RenreVo.ToSydadexConsulta
            ' Only the aliases are kept. An exception from parsing leaves the earlier list in
            ' place.
            _CurrentColumns = sydadexConsulta.Columns.Select(Function(c) c.Alias).ToList
            Return True
        Catch ex As Exception
            If showError Then
                ValmeZo.UserInteraction.Box(ex)
            End If
            Return False
        End Try

    End Function

    Private Function CheckExistColumn(columnName As String, description As String) As Object

        ' An empty column name is always rejected, and the lowercased description fills the
        ' message.
        If columnName.IsNullOrEmpty Then
            Common.UserInteraction.Box(Common.Language.Literals.YouMustSpecifyTheParameterColumnForTheChart, description.ToLowerInvariant)
            Return False
        ElseIf CurrentColumns.EmptyIfNull().IsNotEmpty AndAlso Not CurrentColumns.ContainsInsensitive(columnName) Then
            Common.UserInteraction.Box(String.Format(Common.Language.Literals.TheColumnParameterIsNotFoundTheQuery, columnName))
            Return False
        Else
            Return True
        End If

    End Function

    Overrides Function GuardarCambios() As Boolean

        ' The checks run in this order: the name, the code's validity, the column parse, and the
        ' mode-specific columns. The options are stored and the base save runs only after all of
        ' them pass.
        If Me.Name.IsNullOrEmpty Then
            Common.UserInteraction.Box(Common.Language.Literals.TheNameMustBeSpecified)
            Return False
        End If

        Dim validationOptions = New RenreVoValidationOptions() With {.SentenceType = RenreVoValidationType.Sentence,
            .EngineContext = Me.Project.CreateEngineContext}

        Dim validations = Me.RenreVo.CheckIsValidRenreVo(validationOptions)
        If validations.IsValid = False Then
            Common.UserInteraction.Box(validations)
            Return False
        End If

        ' Columns are parsed only when a visualization is chosen, so mode OnlyTable skips all column
        ' checks.
        If Me.VisualizationMode <> EtlReportVisualizationMode.OnlyTable AndAlso Me.ValidateColumns(True) = False Then Return False

        ' Bars, Areas and Lines need both a Dimension and an Indicator column.
        If Me.IsGraphVisualization Then
            If Not CheckExistColumn(GraphOptions.Dimension, Common.Language.Literals.Dimension) Then Return False
            If Not CheckExistColumn(GraphOptions.Indicator, Common.Language.Literals.Indicator) Then Return False
        End If

        ' Gantt needs a name column, a start date column and an end date column.
        If Me.VisualizationMode = EtlReportVisualizationMode.Gantt Then
            If Not CheckExistColumn(Me.GanttOptions.NameColumn, Common.Language.Literals.Name) Then Return False
            If Not CheckExistColumn(Me.GanttOptions.StartDateColumn, Common.Language.Literals.StartDate) Then Return False
            If Not CheckExistColumn(Me.GanttOptions.EndDateColumn, Common.Language.Literals.EndDate) Then Return False
        End If

        ' Only the options of the chosen mode are stored; OnlyTable clears them, and any other mode
        ' leaves them unchanged.
        Select Case Me.VisualizationMode
            Case EtlReportVisualizationMode.Bars, EtlReportVisualizationMode.Areas, EtlReportVisualizationMode.Lines
                Me.VisualizationOptions = Me.GraphOptions
            Case EtlReportVisualizationMode.Gantt
                Me.VisualizationOptions = GanttOptions

            Case EtlReportVisualizationMode.OnlyTable
                Me.VisualizationOptions = Nothing

        End Select

        ' A null or empty Title is normalized to Nothing.
        If Me.VisualizationOptions IsNot Nothing AndAlso Me.VisualizationOptions.Title.IsNullOrEmpty Then
            Me.VisualizationOptions.Title = Nothing
        End If


        ' The dialog's save result is whatever the base save returns once every check above has
        ' passed.
        Return MyBase.GuardarCambios

    End Function

    Public Shared Function Show(report As EtlReport, project As Proyecto) As Boolean

        Dim pnl = New PanelReportProperties(report, project)


        ' Show returns whatever ShowDialog returns for this panel.
        Return pnl.ShowDialog

    End Function


End Class
End Namespace
