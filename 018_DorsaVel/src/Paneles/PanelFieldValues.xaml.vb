' Shows a data-profile dialog for one column of a table, optionally limited by a subquery. All the
' shared Show overloads reduce their arguments to field, table, subquery and engine context, then
' call the last overload, which runs the dialog and ignores its result.
Imports ValmeZo
Imports Sydadex.Sql

Namespace Paneles
    Partial Public Class PanelFieldValues
        Inherits PanelBase

        Property TableName As String
        Property Subquery As String
        Property ColumnName As String
        Property EngineContext As EngineContext

        Private Sub New(context As EngineContext, field As String, tabla As String, subquery As String)
            MyBase.New(Common.Language.Literals.DataProfile)
            InitializeComponent()
            Me.EngineContext = context
            Me.TableName = tabla
            Me.Subquery = subquery
            Me.ColumnName = field
            DataContext = New Clon(Me)
            AcceptIconVisible = False
            MostrarBtnCancelar = False
        End Sub

        Public Shared Sub Show(cat As ICommonCatalog, field As String, table As String)
            Show(field, table, cat.DataSourceEfectivo.EngineContext)
        End Sub
        Public Shared Sub Show(cat As ICommonCatalog, field As String, table As ITable)
            ' Only this overload supplies a subquery, taken from the table's subquery when it has
            ' one and Nothing otherwise.
            Show(field, table.TableName, table.Subquery?.RenreVo, cat.DataSourceEfectivo.EngineContext)
        End Sub

        Public Shared Sub Show(field As String, table As String, ds As IDataSource)
            Show(field, table, ds.EngineContext)
        End Sub

        Public Shared Sub Show(field As String, table As String, context As EngineContext)
            ' Overloads without a subquery arrive here and pass Nothing for it.
            Show(field, table, Nothing, context)
        End Sub

        Public Shared Sub Show(field As String, table As String, subquery As String, context As EngineContext)
            ExtensionesDePanelBase.ShowDialog(New PanelFieldValues(context, field, table, subquery))
        End Sub

    End Class
End Namespace
