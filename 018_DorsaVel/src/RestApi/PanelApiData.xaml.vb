' Edits an ApiData in a dialog panel. The constructor copies the expression's text form, and
' whether an order position exists, into editable properties before binding the data with
' EstablecerViewModel. On save, GuardarCambios turns that text back into an expression through the
' catalog and clears the ordering fields when ordering is switched off, and only then calls the
' base save. Show builds the panel and returns the result of VentanaBase.MostrarVentana.
Imports System.Windows
Imports Sydadex
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Service.Google
Imports Sydadex.Sql
Imports DorsaVel.Controls
Imports DorsaVel.Reports

Namespace RestApi

    Public Class PanelApiData

        <Paneles.PanelBase.EvitarModificado>
        Public Property SelectedView As PanelApiDataViews
        <ModelProperty> Public Property Expression As IExpression
        <ModelProperty> Public Property Visible As Boolean
        <ModelProperty> Public Property Name As String
        <ModelProperty> Public Property IsDescending As Boolean?
        <ModelProperty> Public Property OrderPosition As Integer?
        ''' <summary>
        ''' The user edits this text, and Expression is rebuilt from it only in GuardarCambios.
        ''' </summary>
        Public Property ExpressionRenreVo As String
        ''' <summary>
        ''' Starts True only when the data already has an OrderPosition. For example, OrderPosition
        ''' 2 gives True and Nothing gives False.
        ''' </summary>
        Public Property ConfigureOrderBy As Boolean
        Public ReadOnly Property Catalog As ICommonCatalog

        Public Sub New(data As ApiData, cat As ICommonCatalog)
            MyBase.New("Data")
            InitializeComponent()
            ' Catalog is read-only, so it is set through its backing field; GuardarCambios needs
            ' it to parse the text.
            _Catalog = cat
            ExpressionRenreVo = data.Expression?.RenreVo
            ConfigureOrderBy = data.OrderPosition IsNot Nothing
            StartSize = New Size(MinWidth, 300)
            EstablecerViewModel(data, False)
            Modificado = True
            AcceptIconVisible = False
            CerrarSinPreguntar = True
        End Sub

#Region "Validate"

        Public Overrides Function GuardarCambios() As Boolean
            Try
                ' Empty or missing text means no expression, and nothing is parsed.
                If ExpressionRenreVo.IsNullOrEmpty Then
                    Expression = Nothing
                Else
                    Expression = ExpressionRenreVo.ToExpression(Catalog)
                End If
                ' With ordering off, both OrderPosition and IsDescending become Nothing, whatever
                ' values were left in them.
                If Not ConfigureOrderBy Then
                    OrderPosition = Nothing
                    IsDescending = Nothing
                End If
                ' The base save runs after the model properties are adjusted, so it sees their
                ' final values.
                Return MyBase.GuardarCambios
            Catch ex As Exception
                ' Any exception, from parsing or from the base save, is shown and the save returns
                ' False.
                BoxError(ex)
                Return False
            End Try
        End Function

#End Region

        Public Shared Function Show(data As ApiData, cat As ICommonCatalog) As Boolean
            Return VentanaBase.MostrarVentana(New PanelApiData(data, cat))
        End Function

    End Class

End Namespace
