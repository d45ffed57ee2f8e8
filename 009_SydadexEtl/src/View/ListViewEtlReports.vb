' A list control for EtlReport items built on ListViewBase. Its static constructor installs the
' shared template and an item template that shows a fixed report icon beside each report's Name.
' Both creation and editing open PanelReportProperties with the bound Project. Deletion asks the
' user before removing the report from Items.
Namespace Sydadex.Etl.View
Public Class ListViewEtlReports
  Inherits Wpf.Controls.ListViewBase(Of EtlReport)

  Shared Sub New()
    OverrideTemplate(GetType(ListViewEtlReports))

    Dim fe As New FrameworkElementFactory(GetType(Wpf.Controls.ImagenConTexto))
    fe.SetValue(Wpf.Controls.ImagenConTexto.ImageSourceProperty, Wpf.Recursos.BitmapImage("/Resources/img/16x16/document_chart.png"))
    fe.SetValue(Wpf.Controls.ImagenConTexto.ImageSizeProperty, 16.0)
    fe.SetValue(Wpf.Controls.ImagenConTexto.TextProperty, New Data.Binding("Name"))

    Dim dt As New DataTemplate() With {.VisualTree = fe}
    ' Overriding the metadata of the read-only ItemTemplate key gives every instance this template
    ' by default, with no per-instance setup.
    ItemTemplatePropertyKey.OverrideMetadata(GetType(ListViewEtlReports), New FrameworkPropertyMetadata(dt))
  End Sub

  Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(ListViewEtlReports))
  Public Property Project As Proyecto
    Get
      Return GetValue(ProjectProperty)
    End Get
    Set(ByVal value As Proyecto)
      SetValue(ProjectProperty, value)
    End Set
  End Property

  Public Overrides ReadOnly Property Caption As String
    Get
      Return Nothing
    End Get
  End Property


  Public Overrides ReadOnly Property ButtonNewCaption As String
    Get
      Return Literals.NewReport
    End Get
  End Property

  Public Sub New()
    ' Edit and delete are the per-item commands, and the edit command is captioned with
    ' Literals.Properties.
    ItemCommands = {EditCommand, DeleteCommand}
    EditCommand.Name = Literals.Properties
  End Sub

  Protected Overrides Function CreateNewItem() As EtlReport
    Dim rep As New EtlReport
    ' The new report is returned only when Show reports True; otherwise Nothing is returned and
    ' the empty report is discarded.
    Return If(PanelReportProperties.Show(rep, Project), rep, Nothing)
  End Function

  Protected Overrides Function EditItem(item As EtlReport) As EtlReport
    ' The panel works on the given report object itself, and its result is ignored: Nothing is
    ' returned whatever the user chose.
    PanelReportProperties.Show(item, Project)
    Return Nothing
  End Function

  Public Overrides Sub Delete(report As EtlReport)
    ' A Nothing report is skipped before the question, so no prompt appears for an empty
    ' selection.
    If report IsNot Nothing AndAlso Common.UserInteraction.Question(String.Format(Literals.AskWantDeleteTheReportParameterBetweenQuotes, report.Name)) Then
      Items.Remove(report)
    End If
  End Sub


End Class

End Namespace
