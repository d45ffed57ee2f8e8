' Code-behind for a dialog that edits a SqlTableModel. The target table name, RenreVo text,
' columns and joins are tagged ModelProperty and loaded from the model through
' EstablecerViewModel. RenreVo is edited through PanelEditorRenreVo. UpdateColumns builds a
' temporary model from the current values to fetch source columns and rebuild the node tree.
' GuardarCambios refuses to save while the target table name is empty.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports System.Windows

Namespace Sydadex.Etl.View
Partial Class PanelSqlTableModel

    Property SelectedView As PanelSqlTableModelViews

    <ModelProperty>
    Property TargetTableName As String
    <ModelProperty>
    Property RenreVo As String
    <ModelProperty>
    Property Columns As IEnumerable(Of ICommonTableColumn)
    <ModelProperty>
    Property Joins As IEnumerable(Of JoinModel)

    Property TableColumnsNode As Nodo
    ReadOnly Property DataSource As Sql.IDataSource
    Private ReadOnly Property Project As Proyecto


    Sub New(sqlTable As SqlTableModel, ds As Sql.IDataSource, p As Proyecto)
        MyBase.New(Literals.DataModelTable)
        InitializeComponent()
        _Project = p
        _DataSource = ds
        ' With no RenreVo, TableColumnsNode stays Nothing until UpdateColumns builds it.
        If sqlTable.RenreVo.IsNotNullOrEmpty Then TableColumnsNode = New NodeTableModelWithColumnsAndJoins(sqlTable, Project)
        StartSize = New Size(MinWidth, MinHeight)
        AcceptIconVisible = False
        EstablecerViewModel(sqlTable, False)
    End Sub


    ReadOnly Property EditRenreVoCommand As New Comando(Sub() EditRenreVo())
    ReadOnly Property UpdateColumnsCommand As New Comando(Sub() UpdateColumns())
    Private Sub UpdateColumns()
        ' The temporary model copies RenreVo, the target name (null becomes empty) and the joins,
        ' which are all the inputs SourceColumns needs here.
        Dim tm As New SqlTableModel With {.RenreVo = Me.RenreVo}
        With tm
            .TargetTableName = Me.TargetTableName.EmptyIfNull
            .Joins = Me.Joins
        End With
        With tm
            ' The fetched columns go both to the panel and to the temporary model, so the node
            ' built from that model shows the refreshed columns.
            Columns = .SourceColumns(DataSource.EngineContext, DataSource)
            .Columns = Columns
            TableColumnsNode = New NodeTableModelWithColumnsAndJoins(tm, Project)
        End With
    End Sub
    Private Sub EditRenreVo()
        Dim o As New Paneles.PanelEditorRenreVoOptions With {
            .RenreVo = Me.RenreVo,
            .ValidateCodeType = RenreVoValidationType.ScriptOrSelect
            }
        ' RenreVo changes only when the editor is accepted. Columns are not refreshed here; that
        ' still needs UpdateColumnsCommand.
        With PanelEditorRenreVo.Show(o, DataSource.EngineContext)
            If .IsAccepted Then Me.RenreVo = .Value
        End With
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' A missing target name shows a message and returns False before the base save runs.
        If Me.TargetTableName.IsNullOrEmpty Then
            UserInteraction.Box(Common.Language.Literals.TheTargetTableNameMustBeSpecified)
            Return False
        End If
        Return MyBase.GuardarCambios
    End Function

    Shared Function Show(sqlTable As SqlTableModel, ds As Sql.IDataSource, p As Proyecto) As Boolean
        Return New PanelSqlTableModel(sqlTable, ds, p).ShowDialog
    End Function

End Class
End Namespace
