' Turns an ETL table into a diagram node with its own context menu and join editing. The
' constructor stores the table statement info, project and execution options, allows drops only
' onto TableModel nodes, and builds children of the same type that share the execution options.
' Menu commands either run queries through an execution handler from those options or edit the
' joins held by a TableModel. Dropping a TableModel onto the node opens the join dialog and adds
' the join. Every join change is followed by a diagram refresh and a view update.
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Class DiagramNodeTableModelEtl
    Inherits DiagramNodeTableModel


    Private _Table As TableStatementInfo
    Private ReadOnly Property Table As TableStatementInfo
        Get
            Return Me._Table
        End Get
    End Property

    Private _Project As Proyecto
    Private ReadOnly Property Project As Proyecto
        Get
            Return Me._Project
        End Get
    End Property

    Private _ExecutionOptions As ProjectExecutionOptions
    Private ReadOnly Property ExecutionOptions As ProjectExecutionOptions
        Get
            Return Me._ExecutionOptions
        End Get
    End Property

    Public Sub New(diagramNode As Common.EntityDiagram, table As TableStatementInfo, executionOptions As ProjectExecutionOptions)
        MyBase.New(diagramNode)
        Me._Table = table
        Me._Project = executionOptions.Project
        Me._ExecutionOptions = executionOptions
        ' Only TableModel tables hold Joins, so only they accept drops that add one.
        Me.AllowDrop = TypeOf diagramNode.Table Is Common.TableModel

        ' Children go through the constructor that looks their table up in the project, reusing
        ' the same executionOptions.
        Me.ChildrenBuilder = Function(child) New DiagramNodeTableModelEtl(child, executionOptions)

        Dim commands As IEnumerable(Of Wpf.Comando)
        ' With no matching table statement, the menu falls back to generic commands built from the
        ' identifier text.
        If table IsNot Nothing Then
            commands = table.Comandos(executionOptions)
        Else
            commands = Me.CreateDefaultTextCommands(executionOptions, diagramNode.TableIdentifier.ToString)
        End If


        ' Field initializers run right after MyBase.New, so the command fields below already exist
        ' here. Edit casts DataModel to BulkAction, which is why these commands are added only for
        ' that model type.
        If TypeOf Me.DataModel Is Common.BulkAction Then
            ' The trailing Nothing entry sits between these commands and the table commands when
            ' the menu is built.
            commands = {EditCommand, JoinPropertiesCommand, ShowValuesCommand, ShowValuesLimitCommand, CountValuesCommand, ShowStatisticsCommand, DeleteJoinCommand, Nothing}.Concat(commands)
        End If
        DevExpress.Xpf.Bars.BarManager.SetDXContextMenu(Me, Wpf.DXFunctions.CrearPopUpMenu(commands))
    End Sub

    Public Sub New(table As TableStatementInfo, model As Common.IDataModel, tableInfo As Common.TableInfo, executionOptions As ProjectExecutionOptions)
        Me.New(New Common.EntityDiagram(tableInfo, model), table, executionOptions)
    End Sub

    Public Sub New(diagramNode As Common.EntityDiagram, executionOptions As ProjectExecutionOptions)
        ' If the project is Nothing or has no matching table, table is Nothing and the default
        ' commands are used.
        Me.New(diagramNode, executionOptions.Project?.BuscarTabla(diagramNode.TableIdentifier.ToString), executionOptions)
    End Sub

    Public Sub New(diagramNode As Common.EntityDiagram, p As Proyecto)
        ' Execution options come from the TableInfo when the diagram table is one, otherwise from
        ' the project's defaults.
        Me.New(diagramNode, p?.BuscarTabla(diagramNode.TableIdentifier.ToString), If(TypeOf diagramNode.Table Is Common.TableInfo, DirectCast(diagramNode.Table, Common.TableInfo).ProjectExecutionOptions(p), p.DefaultExecutionOptions))
    End Sub

#Region "Comandos"
    Private ReadOnly EditCommand As New Comando(Common.Language.Literals.Edit, AddressOf Edit, Nothing) With {
        .Icono = Recursos.BitmapImage("/Resources/img/16x16/pencil.png")
    }

    Private Sub Edit()
        Me.EntityDiagram.Table.Cast(Of Common.TableModel)().ShowEditDialog(DirectCast(Me.DataModel, Common.BulkAction), Me.Project)
    End Sub


    Private ReadOnly ShowValuesCommand As New Comando(Common.Language.Literals.ShowValues, AddressOf ShowValues, Nothing) With {
        .Icono = Recursos.BitmapImage("/Resources/img/16x16/view.png")
    }

    Private Sub ShowValues()
        Dim sql = Common.ExtensionesDeIForeignKey.SelectAllSql(Me.EntityDiagram.TableIdentifier, Nothing)
        Me.ExecutionOptions.CreateExecutionHandler().ExecuteQuery(sql)
    End Sub


    Private ReadOnly ShowValuesLimitCommand As New Comando(Common.Language.Literals.ShowValuesParenthesesOnlyThousandRows, AddressOf ShowValuesLimit, Nothing) With {
        .Icono = Recursos.BitmapImage("/Resources/img/16x16/view.png")
    }

    Private Sub ShowValuesLimit()
        ' Same query target as ShowValues, limited to the top 1000 rows.
        Dim sql = Common.ExtensionesDeIForeignKey.SelectTopSql(Me.EntityDiagram.TableIdentifier, 1000, Nothing)
        Me.ExecutionOptions.CreateExecutionHandler.ExecuteQuery(sql)
    End Sub


    Private ReadOnly CountValuesCommand As New Comando(Common.Language.Literals.CountValues, AddressOf CountValues, Nothing)
    Private Sub CountValues()
        Dim sql = Common.ExtensionesDeIForeignKey.SelectCountSql(Me.EntityDiagram.TableIdentifier)
        Me.ExecutionOptions.CreateExecutionHandler.ExecuteQuery(sql)
    End Sub


    Private ReadOnly ShowStatisticsCommand As New Comando(Common.Language.Literals.ShowStatistics, AddressOf ShowStatistics, Nothing) With {
        .Icono = Recursos.BitmapImage("/Resources/img/16x16/document_pulse.png")
    }
    Private Sub ShowStatistics()
        ' Uses the stored TableStatementInfo's identifier, not the diagram's identifier used by
        ' the query commands.
        Me.ExecutionOptions.CreateExecutionHandler.ShowStatistics(New Wpf.Paneles.PanelDataTableStatisticsOptions With {.TableName = Table.Identifier.FullName})
    End Sub


    ''' <summary>
    ''' Enabled only for a TableModel node that has a parent, because JoinProperties and
    ''' GetParentJoin cast the parent's table to TableModel.
    ''' </summary>
    Private ReadOnly JoinPropertiesCommand As New Comando(Common.Language.Literals.JoinProperties, AddressOf JoinProperties, Function() TypeOf Me.EntityDiagram.Table Is Common.TableModel AndAlso Me.EntityDiagram.ParentNode IsNot Nothing) With {
        .BindVisibility = True
    }

    Private Sub JoinProperties()
        ' The diagram is refreshed only when the panel returns True.
        If PanelJoinModel.Show(DirectCast(Me.GetParentJoin(), Common.JoinModel), DirectCast(Me.EntityDiagram.ParentNode.Table, Common.TableModel), DirectCast(Me.EntityDiagram.Table, Common.TableModel), DirectCast(Me.DataModel, Common.BulkAction)) Then
            Me.EntityDiagram.RefreshDiagram()
            Me.DiagramView.UpdateDiagramView()
        End If
    End Sub

    ''' <summary>
    ''' The join that links this node lives in the parent's Joins, with ParentName holding this
    ''' child's full name, as OnDrop records it. First throws InvalidOperationException if no join
    ''' matches.
    ''' </summary>
    Private Function GetParentJoin() As Common.IJoinModel
        Dim parent As Common.TableModel = DirectCast(Me.EntityDiagram.ParentNode.Table, Common.TableModel)
        Return parent.Joins.First(Function(j) j.ParentName.EsEquivalente(Me.EntityDiagram.TableIdentifier.FullName))
    End Function

    Private ReadOnly DeleteJoinCommand As New Comando(Common.Language.Literals.DeleteJoin, AddressOf DeleteJoin, Function() TypeOf Me.EntityDiagram.Table Is Common.TableModel AndAlso Me.EntityDiagram.ParentNode IsNot Nothing) With {
        .Icono = Recursos.BitmapImage("/Resources/img/16x16/delete2.png"),
        .BindVisibility = True
    }

    Private Sub DeleteJoin()
        Dim parent As Common.TableModel = DirectCast(Me.EntityDiagram.ParentNode.Table, Common.TableModel)
        Dim join As Common.IJoinModel = Me.GetParentJoin
        ' A new list without the join is assigned back instead of changing the existing list in
        ' place.
        parent.Joins = parent.Joins.ExceptOne(DirectCast(join, Common.JoinModel)).ToList
        ' The parent node is refreshed, since the removed join belonged to the parent and this
        ' node drops out of the diagram.
        Me.EntityDiagram.ParentNode.RefreshDiagram()
        Me.DiagramView.UpdateDiagramView()
    End Sub

#End Region


#Region "Eventos"
    Protected Overrides Sub OnDrop(e As DragEventArgs)
        ' A TableModel is read from the drag data, and the cast yields Nothing when the data holds
        ' none.
        Dim tableSource As Common.TableModel = DirectCast(e.Data.GetData(GetType(Common.TableModel)), Common.TableModel)
        If TypeOf Me.EntityDiagram.Table Is Common.TableModel AndAlso tableSource IsNot Nothing Then
            Try
                ' ParentName stores the dropped table's name, which GetParentJoin later searches
                ' for from the dropped table's own node.
                Dim join As New Common.JoinModel With {.ParentName = tableSource.Identifier.FullName}
                ' Columns are loaded from the source when missing. If they are still empty, no
                ' dialog opens and nothing is added.
                If tableSource.Columns.IsNullOrEmpty Then tableSource.UpdateColumnsFromSource(DirectCast(Me.DataModel, Common.BulkAction))
                If tableSource.Columns.IsNotNullOrEmpty AndAlso PanelJoinModel.Show(join, DirectCast(Me.EntityDiagram.Table, Common.TableModel), tableSource, DirectCast(Me.DataModel, Common.BulkAction)) Then
                    Dim tableTarget As Common.TableModel = Me.EntityDiagram.Table.Cast(Of Common.TableModel)()
                    ' The join is added to this node's table, so the dropped table becomes its
                    ' child in the diagram.
                    tableTarget.Joins = tableTarget.Joins.ConcatOne(join).ToList
                    Me.EntityDiagram.RefreshDiagram()
                    Me.DiagramView.UpdateDiagramView()
                End If

            Catch ex As Exception
                ' Failures are shown to the user instead of escaping the drop event.
                UserInteraction.Box(ex)
            End Try

        End If
    End Sub

#End Region
End Class
End Namespace
