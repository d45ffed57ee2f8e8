' Edits a NameTableModel in a dialog against a given data source and project. The constructor
' stores the project and data source, builds a column-and-join node from the incoming table, then
' hands the table to EstablecerViewModel. Three commands act on the current TableName: one reloads
' its columns from the data source and rebuilds the node, and two put a SELECT statement into
' GridValues and refresh it. Saving requires both TableName and TargetTableName before the base
' save runs, and Show opens the panel and returns its dialog result.
Imports System.Windows

Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
    Partial Public Class PanelNameTableModel
        Inherits PanelBase

        Public Sub New(table As NameTableModel, ds As IDataSource, p As Proyecto)
            MyBase.New(Literals.DataModelTable)
            InitializeComponent()
            ' These assignments must come before the node is built, because the node is given
            ' Me.Project.
            _Project = p
            _DataSource = ds
            ' The node is built from the table argument, before EstablecerViewModel runs on the
            ' following lines.
            Me.TableColumnsNode = New NodeTableModelWithColumnsAndJoins(table, Me.Project)
            MyBase.StartSize = New Size(MinWidth, MinHeight)
            MyBase.AcceptIconVisible() = False
            MyBase.EstablecerViewModel(table, False)
        End Sub

        Public Property SelectedView As PanelNameTableModelViews
        <ModelProperty>
        Public Property TableName As String
        <ModelProperty>
        Public Property TargetTableName As String
        <ModelProperty>
        Public Property Columns As IEnumerable(Of Common.ICommonTableColumn)
        <ModelProperty>
        Public Property Joins As IEnumerable(Of Common.JoinModel)
        Public Property TableColumnsNode As Nodo
        Public ReadOnly Property DataSource As IDataSource
        Private ReadOnly Property Project As Proyecto


        ''' <summary>
        ''' Each command wraps a private method in a lambda and is exposed through a read-only
        ''' property.
        ''' </summary>
        Private _UpdateColumnsCommand As New Comando(Sub() UpdateColumns())
        Public ReadOnly Property UpdateColumnsCommand As Comando
            Get
                Return _UpdateColumnsCommand
            End Get
        End Property
        Private _ShowValuesCommand As New Comando(Sub() ShowValues())
        Public ReadOnly Property ShowValuesCommand As Comando
            Get
                Return _ShowValuesCommand
            End Get
        End Property
        Private _ShowTopValuesCommand As New Comando(Sub() ShowTopValues())
        Public ReadOnly Property ShowTopValuesCommand As Comando
            Get
                Return _ShowTopValuesCommand
            End Get
        End Property

        ''' <summary>
        ''' Reads the table info for TableName from the data source and replaces Columns with it. It
        ''' then rebuilds TableColumnsNode from a new NameTableModel that copies the current name,
        ''' target, columns and joins, so only the columns can differ from the previous node.
        ''' </summary>
        Private Sub UpdateColumns()
            DataSource.EngineContext
            Dim info = DataSource.GetTableInfo(TableName.ToIdentifier, Nothing)
            Me.Columns = info.Columns
            Dim tm = New NameTableModel With {.TableName = Me.TableName, .TargetTableName = Me.TargetTableName, .Columns = Me.Columns, .Joins = Me.Joins}
            Me.TableColumnsNode = New NodeTableModelWithColumnsAndJoins(tm, Me.Project)

        End Sub

        Private Sub ShowValues()
            ' Uses the select-all statement for the TableName identifier; Actualizar then
            ' refreshes the grid with it.
            GridValues.RenreVo = DirectCast(Me.TableName.ToIdentifier, Sydadex.Sql.IIdentifier).SelectAllSql(Nothing)
            GridValues.Actualizar()
        End Sub

        Private Sub ShowTopValues()
            ' Same as ShowValues, but uses SelectTopSql with a limit of 1000 instead of
            ' SelectAllSql.
            GridValues.RenreVo = DirectCast(Me.TableName.ToIdentifier, Sydadex.Sql.IIdentifier).SelectTopSql(1000, Nothing)
            GridValues.Actualizar()
        End Sub

        ''' <summary>
        ''' The names are checked in order, and only the first missing one is reported. For example,
        ''' TableName "A" with an empty TargetTableName shows the target-name message and returns
        ''' False without calling the base save.
        ''' </summary>
        Public Overrides Function GuardarCambios() As Boolean
            If Me.TableName.IsNullOrEmpty Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheTableNameMustBeSpecified)
                Return False
            ElseIf Me.TargetTableName.IsNullOrEmpty Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheTargetTableNameMustBeSpecified)
                Return False
            Else
                Return MyBase.GuardarCambios()
            End If
        End Function

        Public Shared Function Show(table As NameTableModel, ds As IDataSource, p As Proyecto) As Boolean
            Dim dlg As PanelNameTableModel = New PanelNameTableModel(table, ds, p)
            Return dlg.ShowDialog()
        End Function

    End Class
End Namespace
