' Tables folder of a database node: each schema child becomes a NodoDbEsquema, and two commands
' are added. One writes a creation script for all tables the execution handler returns, and the
' other drops the tables through that handler.
Imports DorsaVel
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Sydadex.Etl.View
	Friend Class NodeEtlDatabaseTables
		Inherits NodeDatabaseTables

#Region "PROPERTIES"
		Private ReadOnly Project As Proyecto
		Private ReadOnly DataSource As Sql.IDataSource
		Private ReadOnly GenerateStriptOfTableCreationCommand As Comando
		Private ReadOnly DropTablesCommand As Comando

		Private Function GetExecutionHandler() As ProjectExecutionHandler
			Return Project.ExecutionHandler(Me.DataSource)
		End Function
#End Region

#Region "CONSTRUCTOR"
		Public Sub New(p As Proyecto, info As DbInfo, ds As Sql.IDataSource)
			MyBase.New(info)
			GenerateStriptOfTableCreationCommand = New Comando(Literals.GenerateTableCreationScript, AddressOf GenerateStriptOfTableCreation)
			DropTablesCommand = New Comando(Literals.DropTables, Sub() GetExecutionHandler.DropTables)
			Me.Project = p
			Me.DataSource = ds

			Me.Comandos = Me.Comandos.EmptyIfNull.Concat({GenerateStriptOfTableCreationCommand, DropTablesCommand})
			' The database info is passed along so schema nodes can build table nodes for the same
			' database.
			ConstructorNodos = Function(o) New NodoDbEsquema(p, info, ds, DirectCast(o, SchemaInfo))
		End Sub
#End Region

#Region "FUNCTIONS"

		Private Sub GenerateStriptOfTableCreation()
			Dim handler = GetExecutionHandler()
			Dim tables = handler.TryGetAllTablesInfo
			' When TryGetAllTablesInfo returns Nothing, no script is generated.
			If tables IsNot Nothing Then handler.GenerateCreateTablesScript(tables)
		End Sub
#End Region


	End Class
End Namespace
