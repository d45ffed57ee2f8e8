' Edits the query behind one QueryTableModel inside a modal panel, working on a clone of the
' table's query so that nothing is written back until GuardarCambios passes its checks. The Edit
' command copies the panel's current name, columns and query into a temporary QueryTableModel and
' shows the shared edit dialog. Only an accepted dialog replaces Query, TargetTableName, Columns
' and the column tree. The two value commands send the query text, with the engine context's first
' catalog set, to GridValues and refresh it.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class PanelQueryTableModel
    Inherits Wpf.Paneles.PanelBase

    Public Property SelectedView As PanelQueryTableModelViews

#Region "Query Values"

    Public ReadOnly Property QueryReadableString As String
        Get
            If Query Is Nothing Then Return Nothing
            ' Joins the catalog-name phrase with the column-count phrase. It yields Nothing
            ' instead of failing while Query is unset.
            Return $"{String.Format(ValmeZo.Language.Literals.QueryOfCatalogParameterBetweenBrakets, EngineContext.FirstCatalog.Name)} ({String.Format(ValmeZo.Language.Literals.ParameterColumns, Query.Columns.Count)})"
        End Get
    End Property

    Public Property Query As ValmeZo.Query

    <Wpf.ModelProperty>
    Public Property TargetTableName As String

    <Wpf.ModelProperty>
    Public Property Columns As IEnumerable(Of ICommonTableColumn)

    <Wpf.ModelProperty>
    Public Property Joins As IEnumerable(Of JoinModel)

    Public Property TableColumnsNode As Wpf.Nodo

#End Region

    Public ReadOnly Property EngineContext As EngineContext

    Public Sub New(table As QueryTableModel, bulk As BulkAction, p As Proyecto)
        MyBase.New(ValmeZo.Language.Literals.DataModelTable)
        InitializeComponent()
        Me.Project = p
        Me.BulkAction = bulk
        ' The engine context is resolved once per panel. It supplies the catalog used by
        ' QueryReadableString and both value commands.
        EngineContext = bulk.GetEngineContext(table)
        ' Cloning keeps table.Query out of the edits; the original is replaced only at the end of
        ' GuardarCambios.
        Query = table.Query.SydadexClone
        QueryTableModel = table
        TableColumnsNode = New NodeTableModelWithColumnsAndJoins(table, Project)
        StartSize = New System.Windows.Size(MinWidth, MinHeight)
        Me.AcceptIconVisible = False
        EstablecerViewModel(table, False)
    End Sub

    Private ReadOnly BulkAction As BulkAction

    Private ReadOnly Property Project As Proyecto
    Private ReadOnly QueryTableModel As QueryTableModel


    Public ReadOnly Property EditQueryCommand As New Wpf.Comando(Sub() EditQuery())
    Private Sub EditQuery()
        ' The query takes the edited target name before the dialog opens, so the dialog starts
        ' from the name typed in this panel.
        Query.Name = TargetTableName
        ' Built from the panel's current state rather than QueryTableModel, so a second edit
        ' starts from the result of the first.
        Dim t = New QueryTableModel() With {
                    .Columns = Columns,
                    .Query = Query,
                    .SourceName = QueryTableModel.SourceName
                }
        ' Refreshing the columns from source before they are copied back keeps Columns and the
        ' rebuilt node tree consistent with the edited query.
        If t.ShowEditQueryDialog(BulkAction, Project) Then
            t.UpdateColumnsFromSource(BulkAction)
            Query = t.Query
            ' The null-conditional keeps this assignment from throwing if the dialog leaves
            ' t.Query as Nothing.
            TargetTableName = Query?.Name
            Columns = t.Columns
            TableColumnsNode = New NodeTableModelWithColumnsAndJoins(t, Project)
        End If
    End Sub

    Public ReadOnly Property ShowValuesCommand As New Wpf.Comando(Sub() ShowValues())
    Private Sub ShowValues()
        Dim part As Sql.ISydadexConsulta = Query.RenreVo.ToSydadexConsulta
        part.Catalog = EngineContext.FirstCatalog
        GridValues.RenreVo = part.RenreVo
        GridValues.Actualizar()
    End Sub

    Public ReadOnly Property ShowTopValuesCommand As New Wpf.Comando(Sub() ShowTopValues())
    Private Sub ShowTopValues()
        ' The query is rendered to text, parsed, given the first catalog and rendered again, so
        ' the grid sees catalog-qualified SQL.
        Dim sqlText As String = Query.RenreVo
        Dim part As Sql.ISydadexConsulta = sqlText.ToSydadexConsulta
        part.Catalog = EngineContext.FirstCatalog
        ' The limit is fixed at 1000 rows. The grid therefore receives "SELECT TOP 1000 *", a
        ' newline, and then the rendered query.
        sqlText = $"SELECT TOP {1000} *" & vbNewLine & part.RenreVo
        GridValues.RenreVo = sqlText
        GridValues.Actualizar()
    End Sub

    Public Overrides Function GuardarCambios() As Boolean

        ' Validation runs in order: a missing query first, then the target name. Each failure
        ' shows a message and returns False without touching QueryTableModel.
        If Query Is Nothing Then
            UserInteraction.Box(ValmeZo.Language.Literals.NullQueryParameterExceptionMessage)
            Return False
        End If

        If TargetTableName.IsNullOrEmpty Then
            UserInteraction.Box(ValmeZo.Language.Literals.TheTargetTableNameMustBeSpecified)
            Return False
        End If

        ' The edited clone is written back only after both checks pass, just before the base save
        ' runs.
        Me.QueryTableModel.Query = Query
        Return MyBase.GuardarCambios
    End Function

    Public Shared Function Show(table As QueryTableModel, bulk As BulkAction, p As Proyecto) As Boolean
        ' Returns the dialog result directly, so callers learn whether the panel was accepted.
        Return New PanelQueryTableModel(table, bulk, p).ShowDialog
    End Function
End Class
End Namespace
