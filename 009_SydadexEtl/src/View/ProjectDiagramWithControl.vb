' A templated control that pairs a data model diagram with a table preview for one Proyecto.
' Setting Project moves the ProjectFilesChanged subscription from the old project to the new one.
' When files change, the diagram's tables are refreshed at once if the control is visible.
' Otherwise a flag defers the refresh until IsVisibleChanged reports the control visible again.
' OnApplyTemplate locates the two template parts. The preview's ColumnsAndRowsChanged event copies
' its counts into two read-only dependency properties that views can bind to.
Namespace Sydadex.Etl.View
Public Class ProjectDiagramWithControl
  Inherits Control


  Shared Sub New()
    Dim rd = New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/ProjectDiagramControlTemplate.xaml", UriKind.Absolute)}
    ' The template is fetched by the control's type as key, so ProjectDiagramControlTemplate.xaml
    ' must hold a resource keyed by this type.
    TemplateProperty.OverrideMetadata(GetType(ProjectDiagramWithControl), New FrameworkPropertyMetadata(rd(GetType(ProjectDiagramWithControl))))
  End Sub
  Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(ProjectDiagramWithControl), New FrameworkPropertyMetadata(New PropertyChangedCallback(Sub(a, b) OnProjectPropertyChanged(a, b))))
  ''' <summary>
  ''' Unhooking the old project keeps it from holding this control through its event and from
  ''' triggering refreshes for a project that is no longer shown.
  ''' </summary>
  Private Shared Sub OnProjectPropertyChanged(dmdc As ProjectDiagramWithControl, e As DependencyPropertyChangedEventArgs)
    If e.OldValue IsNot Nothing Then
      RemoveHandler DirectCast(e.OldValue, Proyecto).ProjectFilesChanged, AddressOf dmdc.OnProjectFilesChanged
    End If
    If e.NewValue IsNot Nothing Then
      AddHandler DirectCast(e.NewValue, Proyecto).ProjectFilesChanged, AddressOf dmdc.OnProjectFilesChanged
    End If
  End Sub
  Public Property Project As Proyecto
    Get
      Return GetValue(ProjectProperty)
    End Get
    Set(ByVal value As Proyecto)
      SetValue(ProjectProperty, value)
    End Set
  End Property


  Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(ITableModel), GetType(ProjectDiagramWithControl))
  Public Property SelectedItem As ITableModel
    Get
      Return GetValue(SelectedItemProperty)
    End Get
    Set(ByVal value As ITableModel)
      SetValue(SelectedItemProperty, value)
    End Set
  End Property

  ''' <summary>
  ''' Registered read-only, so only this class can write it, through the key in the private setter;
  ''' others can read or bind it. The value is the preview's text.
  ''' </summary>
  Private Shared ReadOnly CurrentColumnsCountPropertyKey As DependencyPropertyKey =
      DependencyProperty.RegisterReadOnly("CurrentColumnsCount", GetType(String),
                          GetType(ProjectDiagramWithControl), New FrameworkPropertyMetadata(Nothing))
  Public Shared ReadOnly CurrentColumnsCountProperty As DependencyProperty = CurrentColumnsCountPropertyKey.DependencyProperty
  Public Property CurrentColumnsCount As String
    Get
      Return GetValue(CurrentColumnsCountProperty)
    End Get
    Private Set(ByVal value As String)
      SetValue(CurrentColumnsCountPropertyKey, value)
    End Set
  End Property

  Private Shared ReadOnly CurrentRowsCountPropertyKey As DependencyPropertyKey =
      DependencyProperty.RegisterReadOnly("CurrentRowsCount", GetType(String),
                          GetType(ProjectDiagramWithControl), New FrameworkPropertyMetadata(Nothing))
  Public Shared ReadOnly CurrentRowsCountProperty As DependencyProperty = CurrentRowsCountPropertyKey.DependencyProperty
  Public Property CurrentRowsCount As String
    Get
      Return GetValue(CurrentRowsCountProperty)
    End Get
    Private Set(ByVal value As String)
      SetValue(CurrentRowsCountPropertyKey, value)
    End Set
  End Property

  Private DataModelDiagram As DataModelDiagramControl
  Private WithEvents TablePreviewInfoControl As TablePreviewInfoControl
  Public Overrides Sub OnApplyTemplate()
    MyBase.OnApplyTemplate()
    ' Either lookup may yield Nothing when the template lacks the part, which is why RefreshTables
    ' uses a null-conditional call.
    DataModelDiagram = DorsaVel.Controls.ExtensionesDeControl.FindTemplateElement(Of DataModelDiagramControl)(Me, "PART_DiagramControl")
    ' Assigning a WithEvents field moves the Handles subscription to the new preview control, so a
    ' re-applied template keeps the counts flowing.
    TablePreviewInfoControl = DorsaVel.Controls.ExtensionesDeControl.FindTemplateElement(Of TablePreviewInfoControl)(Me, "PART_TablePreviewInfoControl")
  End Sub

  Public Sub RefreshTables()
    DataModelDiagram?.RefreshTables()
  End Sub
  Private Sub OnProjectFilesChanged(sender As Object, e As System.EventArgs)
    ' Dispatcher.Invoke runs the check on the control's thread and blocks the raising thread until
    ' it finishes, so the event may come from any thread.
    Dispatcher.Invoke(Sub()

                        If IsVisible Then
                          RefreshTables()
                        Else
                          ' Several changes while hidden set the same flag, so they collapse into
                          ' a single refresh later.
                          _NeedRefreshTables = True
                        End If
                      End Sub)
  End Sub
  Private _NeedRefreshTables As Boolean
  Private Sub OnIsVisibleChanged() Handles Me.IsVisibleChanged
    If _NeedRefreshTables AndAlso IsVisible Then
      ' The flag is cleared before refreshing, so a pending refresh runs only once.
      _NeedRefreshTables = False
      RefreshTables()
    End If
  End Sub

  Private Sub OnTablePreviewInfoControl() Handles TablePreviewInfoControl.ColumnsAndRowsChanged
    ' Both values are copied on every event, with no check for change.
    CurrentColumnsCount = TablePreviewInfoControl.CurrentColumnsCount
    CurrentRowsCount = TablePreviewInfoControl.CurrentRowsCount
  End Sub
End Class
End Namespace
