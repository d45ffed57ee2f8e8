' Edits an ApiData's directory settings in a dialog panel: name, DirectoryKind, an optional filter
' predicate and an expression. The constructor is private, so the panel is built only through
' Show. The constructor copies the text forms of the expression and predicate, and a flag telling
' whether a predicate exists, from the data. GuardarCambios parses those texts through the catalog
' back into expressions before the base save. Parse failures are shown and make the save return
' False.
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Controls
Imports DralaZa
Imports Sydadex.Service.Google
Imports Sydadex.Sql
Imports DorsaVel.Controls
Imports DorsaVel.Reports

Namespace RestApi

    Public Class PanelApiDataDirectory

        <ModelProperty> Public Property Name As String
        <ModelProperty> Public Property DirectoryKind As DirectoryKind
        <ModelProperty> Public Property Predicate As IExpression
        <ModelProperty> Public Property Expression As IExpression
        Public Property IsFiltered As Boolean
        Public Property ExpressionRenreVo As String
        Public Property PredicateRenreVo As String

        Public ReadOnly Property Catalog As ICommonCatalog

        Private Sub New(api As ApiData, cat As ICommonCatalog)
            MyBase.New("Data")
            InitializeComponent()
            _Catalog = cat
            ExpressionRenreVo = api.Expression?.RenreVo
            PredicateRenreVo = api.Predicate?.RenreVo
            ' The filter starts switched on only when the data already has a predicate.
            IsFiltered = api.Predicate IsNot Nothing
            StartSize = New Size(520, 350)
            EstablecerViewModel(api, False)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            Try
                ' The expression is kept only for DirectoryKind.FieldList. For any other kind it
                ' is cleared, even when text such as "X" is present, and that text is never
                ' parsed.
                If ExpressionRenreVo.IsNullOrEmpty OrElse (Not DirectoryKind = DirectoryKind.FieldList) Then
                    Expression = Nothing
                Else
                    Expression = ExpressionRenreVo.ToExpression(Catalog)
                End If
                ' When the filter is off, the predicate is cleared whatever text is left in
                ' PredicateRenreVo.
                If IsFiltered Then
                    Predicate = PredicateRenreVo.ToExpression(Catalog)
                Else
                    Predicate = Nothing
                End If
                ' Expression and Predicate are both settled before the base save runs.
                Return MyBase.GuardarCambios
            Catch ex As Exception
                ' An exception from either parse, or from the base save, is shown, and False is
                ' returned.
                BoxError(ex)
                Return False
            End Try
        End Function

        Public Shared Function Show(apiEndpoint As ApiData, cat As ICommonCatalog) As Boolean
            Return VentanaBase.MostrarVentana(New PanelApiDataDirectory(apiEndpoint, cat))
        End Function

    End Class

End Namespace
