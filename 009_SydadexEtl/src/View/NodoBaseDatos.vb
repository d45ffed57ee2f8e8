' Database node that replaces a NodeDataSource once its info has loaded. Its children are always
' the same two folders, tables and routines, each given the project and data source. Its own
' commands for properties, user management and the data model diagram are placed ahead of those
' the base class set.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View

	Friend Class NodoBaseDatos

		Inherits NodeDatabase

#Region "PROERTIES"

		Private ReadOnly Project As Proyecto
		Public ReadOnly Property IsCurrentConnection As Boolean
		Private ReadOnly DataSource As IDataSource

		Private ReadOnly PropertiesCommand As Comando
		Private ReadOnly ManageUsersCommand As Comando
		Protected ReadOnly ShowDataModelDiagramCommand As Comando

#End Region

#Region "CONSTRUCTOR"

		Public Sub New(pyto As Proyecto, info As DbInfo, ds As IDataSource, name As String, isCurrentConnection As Boolean)
			MyBase.New(info)
			Me.PropertiesCommand = New Comando(Literals.Properties, Sub() PanelDatabaseProperties.ShowDialog(DataSource))
			Me.ManageUsersCommand = New Comando(Literals.ManageUsers, Sub() PanelDatabaseSydadexUsersManagement.ShowDialog(DataSource))
			Me.ShowDataModelDiagramCommand = New Comando(Literals.ShowDataModel, AddressOf ShowDataModelDiagram) With {
			.Icono = Recursos.BitmapImage("/Resources/img/16x16/branch.png")
			}

			Me.Project = pyto
			Me.DataSource = ds

			Texto = name

			_IsCurrentConnection = isCurrentConnection


			' ObtenedorHijos already returns finished nodes, so ConstructorNodos below only casts
			' each one back to Nodo.
			ObtenedorHijos = Function() {
			New NodeEtlDatabaseTables(pyto, info, ds),
			New NodeEtlDatabaseRoutines(pyto, info, ds)
			}

			ConstructorNodos = Function(n) DirectCast(n, Nodo)

			' Comandos here still holds what the base constructor assigned, so the three new
			' commands come first.
			Me.Comandos = {PropertiesCommand, ManageUsersCommand, ShowDataModelDiagramCommand}.Concat(Comandos)
		End Sub

#End Region
		Private Sub ShowDataModelDiagram()
			PanelDataModelDiagram.Show(Me.DatabaseInfo, Project)
		End Sub

	
	End Class

End Namespace
