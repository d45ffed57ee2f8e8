' A templated control that shows the diagram of an ISydadexConsulta in an InstructionDiagram
' template part named "Diagram". Changing Query or Project, or applying the template, calls
' UpdateQueryView. That method does nothing until both the part and a query exist, so it does not
' matter in which order they arrive.
Namespace Sydadex.Etl.View
Public Class QueryDiagram
  Inherits Control

  Shared Sub New()
    Dim rd = New ResourceDictionary() With {.Source = New Uri("pack://application:,,,/TelviZo;component/View/Themes/DiagramTemplates.xaml", UriKind.Absolute)}
    TemplateProperty.OverrideMetadata(GetType(QueryDiagram), New FrameworkPropertyMetadata(rd(GetType(QueryDiagram))))
  End Sub

  ''' <summary>
  ''' Project shares the Query callback, so changing the project redraws the current query, although
  ''' UpdateQueryView never reads Project.
  ''' </summary>
  Public Shared ReadOnly ProjectProperty As DependencyProperty = DependencyProperty.Register("Project", GetType(Proyecto), GetType(QueryDiagram), New FrameworkPropertyMetadata(New PropertyChangedCallback(Sub(a, b) OnQueryChanged(a, b))))
  Public Shared ReadOnly QueryProperty As DependencyProperty = DependencyProperty.Register("Query", GetType(Sql.ISydadexConsulta), GetType(QueryDiagram), New FrameworkPropertyMetadata(New PropertyChangedCallback(Sub(a, b) OnQueryChanged(a, b))))

  Public Property Project As Proyecto
    Get
      Return GetValue(ProjectProperty)
    End Get
    Set(ByVal value As Proyecto)
      SetValue(ProjectProperty, value)
    End Set
  End Property

  Public Property Query As ISydadexConsulta
    Get
      Return GetValue(QueryProperty)
    End Get
    Set(ByVal value As ISydadexConsulta)
      SetValue(QueryProperty, value)
    End Set
  End Property


  Private Shared Sub OnQueryChanged(qd As QueryDiagram, e As DependencyPropertyChangedEventArgs)
    qd.UpdateQueryView()
  End Sub

  Private _Diagram As InstructionDiagram
  Public Overrides Sub OnApplyTemplate()
    MyBase.OnApplyTemplate()
    ' FindName returns Nothing when the template has no element named Diagram, and updates are
    ' then skipped.
    _Diagram = Template.FindName("Diagram", Me)
    UpdateQueryView()
  End Sub

  Private Sub UpdateQueryView()
    ' When Query becomes Nothing, the guard skips the update, so the diagram keeps showing the
    ' previous query.
    If (_Diagram IsNot Nothing AndAlso Query IsNot Nothing) Then
      ' Query.Diagram is evaluated inside Sql.CoreModule.Try, with Nothing given as its second
      ' argument.
      _Diagram.SqlDiagram = Sql.CoreModule.Try(Function() Query.Diagram, Nothing)
    End If
  End Sub


End Class

End Namespace
