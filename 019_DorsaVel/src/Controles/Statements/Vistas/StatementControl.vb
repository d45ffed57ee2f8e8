' Shows a statement's text in a read-only code box, with an optional caption above and an optional
' button that opens the text in a text panel. The constructor binds each child to this control's
' own dependency properties, with Source set to Me, so the view follows whatever the hosting panel
' sets or binds. The order in which children are added fixes the DockPanel layout. The visuals
' read Statement, ShowOptions and ShowLabelExpression. The remaining properties hold context
' values for the panels that set and bind them.
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Controles.Statements.Vistas

    ''' <summary>
    ''' A statement (Statement: its code) shown in a fixed-width box, with the label "Expresión" (ShowLabelExpression)
    ''' and an options bar (ShowOptions: open the code in a text panel). The other properties say where the statement
    ''' comes from, as the panels that show it set them: its kind (StatementType), project (ProyectoActual), the panel
    ''' it belongs to (ContextPanelType), whether it is one of a pool of statements (IsPoolStatement), which statements
    ''' may be chosen (RestrictionToSentencesReferencedInCatalogs), the state of the system it is shown in
    ''' (EstadoSistema) and the method of the context that says whether it can run (CanExecuteMethodName).
    ''' </summary>
    Public Class StatementControl
        Inherits DockPanel

        ''' <summary>
        ''' No metadata is given, so Statement starts as Nothing. The open button turns that into an
        ''' empty string.
        ''' </summary>
        Public Shared ReadOnly StatementProperty As DependencyProperty = DependencyProperty.Register(NameOf(Statement), GetType(String), GetType(StatementControl))
        ''' <summary>
        ''' Typed as Object, StatementType, ProyectoActual and EstadoSistema accept any value with
        ''' no type check.
        ''' </summary>
        Public Shared ReadOnly StatementTypeProperty As DependencyProperty = DependencyProperty.Register(NameOf(StatementType), GetType(Object), GetType(StatementControl))
        Public Shared ReadOnly ProyectoActualProperty As DependencyProperty = DependencyProperty.Register(NameOf(ProyectoActual), GetType(Object), GetType(StatementControl))
        Public Shared ReadOnly EstadoSistemaProperty As DependencyProperty = DependencyProperty.Register(NameOf(EstadoSistema), GetType(Object), GetType(StatementControl))
        ''' <summary>
        ''' ShowOptions and ShowLabelExpression default to True, so the button and the caption
        ''' appear unless a panel sets them to False.
        ''' </summary>
        Public Shared ReadOnly ShowOptionsProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowOptions), GetType(Boolean), GetType(StatementControl), New FrameworkPropertyMetadata(True))
        Public Shared ReadOnly ShowLabelExpressionProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowLabelExpression), GetType(Boolean), GetType(StatementControl), New FrameworkPropertyMetadata(True))
        ''' <summary>
        ''' Registered without metadata, IsPoolStatement defaults to False, the Boolean default.
        ''' </summary>
        Public Shared ReadOnly IsPoolStatementProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsPoolStatement), GetType(Boolean), GetType(StatementControl))
        ''' <summary>
        ''' SetValue accepts only Type instances here, and the default is Nothing.
        ''' </summary>
        Public Shared ReadOnly ContextPanelTypeProperty As DependencyProperty = DependencyProperty.Register(NameOf(ContextPanelType), GetType(Type), GetType(StatementControl))
        Public Shared ReadOnly CanExecuteMethodNameProperty As DependencyProperty = DependencyProperty.Register(NameOf(CanExecuteMethodName), GetType(String), GetType(StatementControl))
        Public Shared ReadOnly RestrictionToSentencesReferencedInCatalogsProperty As DependencyProperty = DependencyProperty.Register(NameOf(RestrictionToSentencesReferencedInCatalogs), GetType(Object), GetType(StatementControl))

        Public Sub New()
            Dim etiqueta As New TextBlock With {.Text = "Expresión", .FontWeight = FontWeights.DemiBold, .Margin = New Thickness(3)}
            ' BooleanToVisibilityConverter maps False to Collapsed, so a hidden caption also gives
            ' up its space.
            etiqueta.SetBinding(VisibilityProperty, New Binding(NameOf(ShowLabelExpression)) With {.Source = Me, .Converter = New BooleanToVisibilityConverter})
            DockPanel.SetDock(etiqueta, Dock.Top)
            ' Statement is read when the button is clicked, not when the command is built, so the
            ' panel receives the current text.
            Dim abrir As New Button With {.Content = "...", .Margin = New Thickness(3, 0, 0, 0), .VerticalAlignment = VerticalAlignment.Top,
                                          .Command = New Comando(Sub(o) Paneles.PanelTexto.Show(If(Statement, String.Empty), True))}
            ' The button is bound the same way as the caption, so ShowOptions set to False removes
            ' it from the layout.
            abrir.SetBinding(VisibilityProperty, New Binding(NameOf(ShowOptions)) With {.Source = Me, .Converter = New BooleanToVisibilityConverter})
            DockPanel.SetDock(abrir, Dock.Right)
            Dim codigo As New TextBox With {.IsReadOnly = True, .FontFamily = New FontFamily("Consolas"), .TextWrapping = TextWrapping.Wrap,
                                            .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}
            ' OneWay fits the read-only box: text never flows back into Statement, and changes to
            ' Statement always refresh the box.
            codigo.SetBinding(TextBox.TextProperty, New Binding(NameOf(Statement)) With {.Source = Me, .Mode = BindingMode.OneWay})
            Children.Add(etiqueta)
            Children.Add(abrir)
            ' The caption docks at the top and the button docks at the right. The code box is
            ' added last, so with the DockPanel's default LastChildFill it takes the space left
            ' below the caption and beside the button.
            Children.Add(codigo)
        End Sub

        Public Property Statement As String
            Get
                ' GetValue returns Object, and the Return converts it implicitly. Statement can be
                ' Nothing, since it has no default.
                Return GetValue(StatementProperty)
            End Get
            Set(value As String)
                SetValue(StatementProperty, value)
            End Set
        End Property

        Public Property StatementType As Object
            Get
                Return GetValue(StatementTypeProperty)
            End Get
            Set(value As Object)
                SetValue(StatementTypeProperty, value)
            End Set
        End Property

        Public Property ProyectoActual As Object
            Get
                Return GetValue(ProyectoActualProperty)
            End Get
            Set(value As Object)
                SetValue(ProyectoActualProperty, value)
            End Set
        End Property

        Public Property EstadoSistema As Object
            Get
                Return GetValue(EstadoSistemaProperty)
            End Get
            Set(value As Object)
                SetValue(EstadoSistemaProperty, value)
            End Set
        End Property

        Public Property ShowOptions As Boolean
            Get
                ' The registered default of True means this getter never converts Nothing, even
                ' before any value is set.
                Return GetValue(ShowOptionsProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowOptionsProperty, value)
            End Set
        End Property

        Public Property ShowLabelExpression As Boolean
            Get
                Return GetValue(ShowLabelExpressionProperty)
            End Get
            Set(value As Boolean)
                SetValue(ShowLabelExpressionProperty, value)
            End Set
        End Property

        Public Property IsPoolStatement As Boolean
            Get
                ' With the Boolean default of False, an unset IsPoolStatement reads as False.
                Return GetValue(IsPoolStatementProperty)
            End Get
            Set(value As Boolean)
                SetValue(IsPoolStatementProperty, value)
            End Set
        End Property

        Public Property ContextPanelType As Type
            Get
                Return GetValue(ContextPanelTypeProperty)
            End Get
            Set(value As Type)
                SetValue(ContextPanelTypeProperty, value)
            End Set
        End Property

        Public Property CanExecuteMethodName As String
            Get
                ' No default is registered, so an unset CanExecuteMethodName reads as Nothing.
                Return GetValue(CanExecuteMethodNameProperty)
            End Get
            Set(value As String)
                SetValue(CanExecuteMethodNameProperty, value)
            End Set
        End Property

        Public Property RestrictionToSentencesReferencedInCatalogs As Object
            Get
                Return GetValue(RestrictionToSentencesReferencedInCatalogsProperty)
            End Get
            Set(value As Object)
                SetValue(RestrictionToSentencesReferencedInCatalogsProperty, value)
            End Set
        End Property

    End Class

End Namespace
