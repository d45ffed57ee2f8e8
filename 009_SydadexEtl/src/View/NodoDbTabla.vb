' Builds the tree nodes for one database table or view and for its column, foreign-key, constraint
' and index folders, each with its own context-menu commands. Every node keeps the project and
' data source it was built with and hands them to the children it creates through ConstructorNodos
' or ObtenedorHijos. Drop commands build an engine action and pass it to the project's execution
' handler. Single-item drops refresh the parent node from the handler's status callback, while
' folder-level delete-all commands refresh their own folder straight after the call.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
''' <summary>
''' Node for one table or view, whose menu depends on Table.IsView.
''' </summary>
Friend Class NodoDbTabla
  Inherits NodeDatabaseTable

  Private ReadOnly Proyecto As Proyecto
  Private ReadOnly DbInfo As DbInfo
  Private ReadOnly DataSource As IDataSource
  ''' <summary>
  ''' These lambdas read Table, Instruccion and DataSource only when a command runs, so they see the
  ''' values the constructor assigns after these initializers.
  ''' </summary>
  Private ReadOnly PropertiesCommand As New Comando(Literals.Properties, Sub() PanelTableProperties.ShowDialog(Table))
  ''' <summary>
  ''' Open is enabled only while the project holds a statement matching this table or view, and
  ''' double-click is wired to this same command.
  ''' </summary>
  Private ReadOnly OpenFileCommand As New Comando(Literals.Open, Sub() Me.AbrirEnEditor(Instruccion), Function() Instruccion IsNot Nothing)
  ''' <summary>
  ''' Reads up to Proyecto.MaxRows rows, while the next command builds its own query capped at 1000
  ''' rows; both are disabled when no data source was given.
  ''' </summary>
  Private ReadOnly ShowValuesCommand As New Comando(Literals.ShowValues, Sub() Wpf.Paneles.PanelValores.Mostrar(DataSource, Table, Proyecto.MaxRows), Function() DataSource IsNot Nothing) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/view.png")}
  Private ReadOnly ShowValuesLimitCommand As New Comando(Literals.ShowValuesParenthesesOnlyThousandRows, Sub() Wpf.Paneles.PanelValores.Mostrar(DataSource, Table.Identifier.SelectTopSql(1000, Nothing)), Function() DataSource IsNot Nothing) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/view.png")}
  Private ReadOnly CountValuesCommand As New Comando(Literals.CountValues, Sub() Wpf.Paneles.PanelValores.Mostrar(DataSource, Table.Identifier.SelectCountSql()))
  Private ReadOnly ShowElementsCommand As New Comando(Literals.ShowElements, Sub() PanelRowsDescriptions.Show(Table.RowDescriptions, Table)) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/view.png")}
  Private ReadOnly ShowStatisticsCommand As New Comando(Literals.ShowStatistics, Sub() Me.Proyecto.ExecutionHandler(DataSource).ShowStatistics(New Wpf.Paneles.PanelDataTableStatisticsOptions With {.TableName = Me.Table.Identifier.FullName})) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/document_pulse.png")}
  Private ReadOnly DropCommand As New Comando(Literals.Delete, Sub() DropTable()) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}
  ''' <summary>
  ''' Uses the same condition as Open, so it applies only to objects the project itself defines.
  ''' </summary>
  Private ReadOnly UsesInCatalogsCommand As New Comando(Literals.UsesInCatalogs, Sub() PanelTableReferencesInCatalogs.Show(Instruccion), Function() Instruccion IsNot Nothing) With {.BindVisibility = True}
  Private ReadOnly ShowDiagramCommand As New Comando(Literals.ShowDiagram, Sub() PanelTableDiagram.Show(Instruccion, DbInfo, Table, New ProjectExecutionOptions(Proyecto, False) With {.DataSource = DataSource})) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/branch.png")}

  ''' <summary>
  ''' Searched again on every read and never cached, so each enable check runs a fresh lookup by
  ''' FullTableName, in views or in tables depending on IsView.
  ''' </summary>
  Private ReadOnly Property Instruccion() As TableOrViewStatementInfo
    Get
      Return If(Table.IsView, Proyecto.BuscarVista(Table.FullTableName), Proyecto.BuscarTabla(Table.FullTableName))
    End Get
  End Property

  Sub New(pyto As Proyecto, dbinfo As DbInfo, ds As IDataSource, tabla As TableInfo)
    MyBase.New(tabla)
    Me.Proyecto = pyto
    Me.DbInfo = dbinfo
    Me.DataSource = ds
    ComandoDobleClick = OpenFileCommand
    ' ActualizarCommand comes from the base node. A view gets these nine plus Delete, ten in all;
    ' a table also gets Diagram, eleven, and Delete is always appended last.
    Dim Cmds As IEnumerable(Of Comando) = {PropertiesCommand, OpenFileCommand, UsesInCatalogsCommand, ActualizarCommand, ShowValuesCommand, ShowValuesLimitCommand, CountValuesCommand, ShowElementsCommand, ShowStatisticsCommand}
    If Not Table.IsView Then
      Cmds = Cmds.ConcatOne(ShowDiagramCommand)
    End If
    Cmds = Cmds.ConcatOne(DropCommand)
    Comandos = Cmds
    ' The four child folders are only created when this function is called, and each receives the
    ' same table, project and data source. DbInfo is not passed down.
    ObtenedorHijos = Function()
                       Return {
                         New NodoCarpetaCalumnas(Table, pyto, ds),
                         New NodeForeignKeyFolder(Table, pyto, ds),
                         New NodeConstraintsFolder(Table, pyto, ds),
                         New NodeIndexesFolder(Table, pyto, ds)
                       }
                     End Function
    ' ObtenedorHijos already returns nodes, so the constructor only casts them.
    ConstructorNodos = Function(n) CType(n, Nodo)
    Dropable = True
    ' Runs last, after the commands and child setup are in place.
    Me.RefreshIcon()
  End Sub

  ''' <summary>
  ''' A view is dropped by its identifier alone, while a table's drop action receives the whole
  ''' TableInfo; both are "if exists" actions.
  ''' </summary>
  Public Sub DropTable()
    Dim Accion As EngineAction = Nothing
    If Table.IsView Then
      Accion = New DropViewIfExistsAction(Table.Identifier)
    Else
      Accion = New DropTableIfExistsAction(Table)
    End If
    ' The refresh runs only on a Correct status and only when the parent is a NodoDbEsquema. Under any
    ' other parent, the tree keeps showing the dropped object until it is refreshed some other
    ' way.
    Dim Handler = Me.Proyecto.ExecutionHandler(DataSource, Sub(status)
                                                             If status = ExecutionStatus.Correct Then
                                                               If TypeOf NodoPadre Is NodoDbEsquema Then
                                                                 NodoPadre.Cast(Of NodoDbEsquema)().Actualizar()
                                                               End If
                                                             End If
                                                           End Sub)

    Handler.ExecuteInteractive(Accion)
  End Sub

End Class

''' <summary>
''' Folder of the table's foreign keys, with a delete-all command added to the inherited menu.
''' </summary>
Friend Class NodeForeignKeyFolder
  Inherits NodeDatabaseForeignKeysFolder

  Private ReadOnly Project As Proyecto
  Private ReadOnly DataSource As IDataSource
  Private ReadOnly DeleteAllCommand As New Comando(Literals.DeleteAllFemalePlural, Sub() DeleteAll)

  Sub New(table As TableInfo, pyto As Proyecto, ds As IDataSource)
    MyBase.New(table)
    Project = pyto
    DataSource = ds
    ' Each child item is cast to ForeignKey and wrapped in a node that shares this folder's table,
    ' project and data source.
    ConstructorNodos = Function(fk) New NodeEtlForeignKey(CType(fk, ForeignKey), table, pyto, ds)
    Comandos = Comandos.Concat({DeleteAllCommand})
  End Sub

  Private Sub DeleteAll()
    ' Runs before GetConstraints on the next line, so the constraint list is read after this
    ' reset.
    Table.ForgetConstraints()
    ' Only constraints with IsForeignKey are dropped; other constraints on the table stay.
    Project.ExecutionHandler(DataSource).DropTableConstraints(Table.Identifier, Table.GetConstraints.Where(Function(c) c.IsForeignKey), True)
    ' Refreshes right after the drop call whatever its outcome. The single-item drops refresh only
    ' on a Correct status.
    Actualizar()
  End Sub

End Class

''' <summary>
''' One foreign key node, adding relation values and drop to the inherited commands.
''' </summary>
Friend Class NodeEtlForeignKey
  Inherits NodeForeignKey

  Private ReadOnly Project As Proyecto
  Private ReadOnly DataSource As IDataSource
  Private ReadOnly ShowRelationValuesCommand As New Comando(Literals.ShowRelationValues, Sub() ShowRelationValues()) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/view.png")}
  Private ReadOnly DropCommand As New Comando(Literals.Delete, Sub() DropForeignKey()) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}

  Public Sub New(fk As ForeignKey, table As TableInfo, pyto As Proyecto, ds As IDataSource)
    MyBase.New(fk, table)
    Project = pyto
    DataSource = ds
    Comandos = Comandos.Concat({ShowRelationValuesCommand, DropCommand})
  End Sub

  Public Sub ShowRelationValues()
    PanelRelationValues.ShowDialog(ForeignKey, DataSource)
  End Sub

  ''' <summary>
  ''' The drop action is built from the foreign key alone. The parent refreshes only on a Correct
  ''' status and only when a parent exists.
  ''' </summary>
  Public Sub DropForeignKey()
    Dim Handler = Project.ExecutionHandler(DataSource, Sub(status)
                                                         If status = ExecutionStatus.Correct Then
                                                           If NodoPadre IsNot Nothing Then
                                                             NodoPadre.Actualizar()
                                                           End If
                                                         End If
                                                       End Sub)

    Handler.ExecuteInteractive(New DropTableConstraintAction(ForeignKey))
  End Sub
End Class


''' <summary>
''' Folder of all table constraints, mirroring the foreign-key folder but without filtering.
''' </summary>
Friend Class NodeConstraintsFolder
  Inherits NodeDatabaseConstraintsFolder
  Private _Project As Proyecto
  Private ReadOnly DataSource As IDataSource
  Private ReadOnly DeleteAllCommand As New Comando(Literals.DeleteAllFemalePlural, Sub() DeleteAll)

  Public ReadOnly Property Project As Proyecto
    Get
      Return Me._Project
    End Get
  End Property

  Public Sub New(table As TableInfo, pyto As Proyecto, ds As IDataSource)
    MyBase.New(table)
    Me._Project = pyto
    Me.DataSource = ds
    Me.ConstructorNodos = Function(index) New NodeTableConstraint(CType(index, ConstraintInfo), table, pyto, ds)
    Comandos = Comandos.Concat({DeleteAllCommand})
  End Sub

  Private Sub DeleteAll()
    Me.Table.ForgetConstraints()
    ' Drops every constraint GetConstraints returns, foreign keys included, yet only this folder
    ' is refreshed afterwards.
    Me.Project.ExecutionHandler(Me.DataSource).DropTableConstraints(Me.Table.Identifier, Me.Table.GetConstraints(), True)
    Me.Actualizar()
  End Sub

End Class

''' <summary>
''' One constraint node. Its menu replaces the inherited commands rather than extending them.
''' </summary>
Friend Class NodeTableConstraint
  Inherits NodeDatabaseTableConstraint

  Protected ReadOnly Table As TableInfo

  Private ReadOnly Project As Proyecto
  Private ReadOnly DataSource As IDataSource
  ''' <summary>
  ''' Shows the constraint's description text under the Restriction caption.
  ''' </summary>
  Private ReadOnly DescriptionCommand As New Comando(Literals.Properties, Sub() Wpf.Paneles.PanelTexto.Show(Literals.Restriction, Me.Constraint.Description))
  Private ReadOnly DropCommand As New Comando(Literals.Delete, Sub() DropConstraint()) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}

  Public Sub New(constraint As ConstraintInfo, table As TableInfo, proj As Proyecto, ds As IDataSource)
    MyBase.New(constraint)
    Me.Table = table
    Me.Project = proj
    Me.DataSource = ds
    Me.Comandos = {DescriptionCommand, DropCommand}
  End Sub

  ''' <summary>
  ''' Refreshes the parent folder only when execution ends with a Correct status, and does nothing
  ''' when the node has no parent.
  ''' </summary>
  Private Sub DropConstraint()
    Dim Handler = Me.Project.ExecutionHandler(Me.DataSource, Sub(status)
                                                               If status = ExecutionStatus.Correct Then
                                                                 If Me.NodoPadre IsNot Nothing Then
                                                                   Me.NodoPadre.Actualizar()
                                                                 End If
                                                               End If
                                                             End Sub)

    ' Unlike the foreign-key drop, this action gets the table identifier next to the constraint.
    Handler.ExecuteInteractive(New DropTableConstraintAction(Me.Table.Identifier, Me.Constraint))
  End Sub

End Class

''' <summary>
''' Folder of the table's indexes, with a delete-all command appended to the inherited ones.
''' </summary>
Friend Class NodeIndexesFolder
  Inherits NodeDatabaseIndexesFolder

  Private _Project As Proyecto
  Private ReadOnly DataSource As IDataSource
  Private ReadOnly DeleteAllCommand As New Comando(Literals.DeleteAllMalePlural, Sub() DeleteAll)

  Public ReadOnly Property Project As Proyecto
    Get
      Return Me._Project
    End Get
  End Property

  Public Sub New(table As TableInfo, pyto As Proyecto, ds As IDataSource)
    MyBase.New(table)
    Me._Project = pyto
    Me.DataSource = ds
    Me.ConstructorNodos = Function(index) New NodeTableIndex(CType(index, IndexInfo), table, pyto, ds)
    Comandos = Comandos.Concat({DeleteAllCommand})
  End Sub

  Private Sub DeleteAll()
    ' No reset comes before GetIndexes here, unlike the constraint folders. The folder refreshes
    ' right after the call, whatever the outcome.
    Me.Project.ExecutionHandler(Me.DataSource).DropTableIndexes(Me.Table.Identifier, Me.Table.GetIndexes(), True)
    Me.Actualizar()
  End Sub

End Class

''' <summary>
''' Shares its name with the DorsaVel base type, so the base is written fully qualified.
''' </summary>
Friend Class NodeTableIndex
  Inherits DorsaVel.NodeTableIndex
  Private ReadOnly Table As TableInfo
  Private ReadOnly Project As Proyecto
  Private ReadOnly DataSource As IDataSource
  Private ReadOnly DropCommand As New Comando(Literals.Delete, Sub() DropIndex()) With {.Icono = Wpf.Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}

  Public Sub New(index As IndexInfo, table As TableInfo, proj As Proyecto, ds As IDataSource)
    MyBase.New(index)
    Me.Table = table
    Me.Project = proj
    Me.DataSource = ds
    ' DescriptionCommand comes from the base class. Assigning the array replaces the inherited
    ' menu with exactly two commands.
    Me.Comandos = {DescriptionCommand, DropCommand}
  End Sub

  Private Sub DropIndex()
    Dim Handler = Me.Project.ExecutionHandler(Me.DataSource, Sub(status)
                                                               If status = ExecutionStatus.Correct Then
                                                                 If Me.NodoPadre IsNot Nothing Then
                                                                   Me.NodoPadre.Actualizar()
                                                                 End If
                                                               End If
                                                             End Sub)

    ' The index builds its own drop action from the table identifier. The parent folder refreshes
    ' only on a Correct status.
    Handler.ExecuteInteractive(Me.Index.DropAction(Me.Table.Identifier))
  End Sub

End Class

''' <summary>
''' Folder of columns, which turns each ColumnInfo into a column node bound to this table's project
''' and data source.
''' </summary>
Friend Class NodoCarpetaCalumnas
  Inherits NodeDatabaseFieldsFolder

  Sub New(tabla As TableInfo, proj As Proyecto, ds As IDataSource)
    MyBase.New(tabla)
    ConstructorNodos = Function(o) New NodoColumna(CType(o, ColumnInfo), tabla, proj, ds)
  End Sub
End Class

Friend Class NodoColumna
  Inherits NodeDbFieldBase

  Sub New(campo As ColumnInfo, table As TableInfo, proj As Proyecto, ds As Sql.IDataSource)
    MyBase.New(campo)
    ' The menu comes entirely from the column itself. OnDropColumn is handed over as the callback,
    ' and ColumnInfo.Commands decides when it is invoked.
    Me.Comandos = campo.Commands(proj, ds, Sub() OnDropColumn())
  End Sub

  ''' <summary>
  ''' Refreshes the parent folder so the column list is read again. It does nothing when the node
  ''' has no parent.
  ''' </summary>
  Private Sub OnDropColumn()
    If NodoPadre IsNot Nothing Then
      NodoPadre.Actualizar
    End If
  End Sub

End Class

End Namespace
