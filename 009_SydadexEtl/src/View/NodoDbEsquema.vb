' Schema node under the tables folder. Its children are the schema's tables that pass the
' project's table filter, each wrapped as a NodoDbTabla. It adds commands to show the schema's
' data model diagram, generate creation scripts for its tables and drop them.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
	Friend Class NodoDbEsquema

		Inherits NodeDatabaseSchema

#Region "PROPERTIES"
		Private ReadOnly Project As Proyecto
		Private ReadOnly DataSource As IDataSource
		Private ReadOnly GenerateStriptOfTableCreationCommand As Comando
		Private ReadOnly DropTablesCommand As Comando
		Protected ReadOnly ShowDataModelDiagramCommand As Comando

#End Region

#Region "CONSTRUCTOR"

		Public Sub New(pyto As Proyecto, dbInfo As DbInfo, ds As IDataSource, schema As SchemaInfo)
			MyBase.New(schema)
			' Both commands act on this schema's tables only, while the folder's versions work
			' through the handler's full table list.
			GenerateStriptOfTableCreationCommand = New Comando(Literals.GenerateTableCreationScript, Sub() Project.ExecutionHandler(DataSource).GenerateCreateTablesScript(Me.Schema.TryGetTables))
			DropTablesCommand = New Comando(Literals.DropTables, Sub() Me.Schema.DropTables(Project, DataSource))
			ShowDataModelDiagramCommand = New Comando(Literals.ShowDataModel, AddressOf ShowDataModelDiagram) With {
			  .Icono = Recursos.BitmapImage("/Resources/img/16x16/branch.png")
			  }

			Project = pyto
			Me.DataSource = ds

			Comandos = Comandos.EmptyIfNull.Concat({ShowDataModelDiagramCommand, GenerateStriptOfTableCreationCommand, DropTablesCommand})
			ConstructorNodos = Function(o) New NodoDbTabla(Me.Project, dbInfo, ds, DirectCast(o, TableInfo))
			' The filter is read each time children are fetched, so a changed Project.TableFilter
			' takes effect on the next load; a table shows only if its full name matches the
			' filter's wildcards.
			ObtenedorHijos = Function() From t In Me.Schema.Tables Where t.FullTableName.MatchWildCards(Project.TableFilter)
		End Sub

#End Region

		Private Sub ShowDataModelDiagram()
			PanelDataModelDiagram.Show(Schema, Project)
		End Sub


	End Class
End Namespace
