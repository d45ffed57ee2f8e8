' Dialog that edits a SqlVariable's Name, DataType and Expression, with the expression edited as
' text in ExpressionRenreVo. On save the text is parsed back into an expression against the
' catalog before the base save runs. Show is the only way to build the dialog and returns the
' window's result.
Imports ValmeZo.Language
Imports DralaZa
Imports DorsaVel.Paneles

Namespace RestApi
Class PanelApiVariable

#Region "Creacion"

    <ModelProperty()> _
    Public Property Name As String
    <ModelProperty()> _
    Public Property DataType As String
    <ModelProperty()> _
    Public Property Expression As Sql.IExpression
    Public Property ExpressionRenreVo As String
    Public ReadOnly Property Catalog As Common.ICommonCatalog

    Private Sub New(variable As SqlVariable, cat As Common.ICommonCatalog)
        MyBase.New(Literals.Variable)

        InitializeComponent()

        _Catalog = cat

        ' The null-conditional leaves the text Nothing when the variable has no expression, so the
        ' box starts empty.
        ExpressionRenreVo = variable.Expression?.RenreVo
        StartSize = New System.Windows.Size(400, 100)

        EstablecerViewModel(variable, False)
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        Try
            ' Empty text clears the expression rather than trying to parse it.
            If ExpressionRenreVo.IsNullOrEmpty Then
                Expression = Nothing
            Else
                Expression = ExpressionRenreVo.ToExpression(Catalog)
            End If

            Return MyBase.GuardarCambios()
        Catch ex As Exception
            ' A parse or save error is shown to the user and reported as False, so callers see the
            ' edit as not saved.
            Common.UserInteraction.BoxError(ex)
            Return False
        End Try

    End Function

    Public Shared Function Show(variable As SqlVariable, cat As Common.ICommonCatalog) As Boolean
        Return VentanaBase.MostrarVentana(New PanelApiVariable(variable, cat))
    End Function

#End Region
End Class
End Namespace
