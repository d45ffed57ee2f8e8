Namespace ParamPatterns

    ''' <summary>
    ''' A tool bar button that edits the formula of an <see cref="EditorRenreVo"/> (Target) in
    ''' <see cref="RestApi.PanelExpressionEditor"/> against the catalog of the Dashboard, and writes the accepted text
    ''' back to the editor's SQL.
    ''' </summary>
    Public Class ButtonExpressionEditor
        Inherits Button

        Public Shared ReadOnly TargetProperty As DependencyProperty = DependencyProperty.Register(NameOf(Target), GetType(EditorRenreVo), GetType(ButtonExpressionEditor))
        Public Shared ReadOnly DashboardProperty As DependencyProperty = DependencyProperty.Register(NameOf(Dashboard), GetType(Dashboard), GetType(ButtonExpressionEditor))

        Public Sub New()
            Content = "ƒx"
            ToolTip = Literals.ExpressionEditor
        End Sub

        Public Property Target As EditorRenreVo
            Get
                Return GetValue(TargetProperty)
            End Get
            Set(value As EditorRenreVo)
                SetValue(TargetProperty, value)
            End Set
        End Property

        Public Property Dashboard As Dashboard
            Get
                Return GetValue(DashboardProperty)
            End Get
            Set(value As Dashboard)
                SetValue(DashboardProperty, value)
            End Set
        End Property

        Protected Overrides Sub OnClick()
            MyBase.OnClick()
            If Target Is Nothing Then Return
            Target.SQL = RestApi.PanelExpressionEditor.Show(Target.SQL, Dashboard?.Catalogo)
        End Sub

    End Class

End Namespace
