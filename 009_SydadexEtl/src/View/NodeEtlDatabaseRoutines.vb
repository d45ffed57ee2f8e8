' Folder node for a database's routines that appends a command dropping all of them and builds
' each child as a NodeEtlDatabaseRoutine sharing this node's project and data source.
Imports DorsaVel
Imports DorsaVel.Paneles
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Sydadex.Etl.View
	Friend Class NodeEtlDatabaseRoutines
		Inherits NodeDatabaseRoutinesFolder

#Region "PROPERTIES"
		Private ReadOnly Project As Proyecto
		Private ReadOnly DataSource As Sql.IDataSource
		Private ReadOnly DropRoutinesCommand As Comando
#End Region

#Region "CONSTRUCTOR"
		Public Sub New(p As Proyecto, db As DbInfo, ds As Sql.IDataSource)
			MyBase.New(db)
			Me.DropRoutinesCommand = New Comando(Literals.DeleteAllMalePlural, Sub() Project.ExecutionHandler(DataSource).DropRoutines())
			Project = p
			Me.DataSource = ds
			' EmptyIfNull lets the drop command be appended even when the base class set no
			' commands.
			Me.Comandos = Comandos.EmptyIfNull.ConcatOne(Me.DropRoutinesCommand)
			ConstructorNodos = Function(r) New NodeEtlDatabaseRoutine(p, DirectCast(r, RoutineInfo), ds)
		End Sub
#End Region
	End Class
End Namespace
