' Represents one stored routine of a database in the tree, with commands to open its script from
' the project, execute it and drop it. The execute and drop commands run through the project's
' execution handler for the node's data source, and functions get no execute command.
Imports DorsaVel
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Sydadex.Etl.View
	Friend Class NodeEtlDatabaseRoutine
		Inherits NodeDatabaseRoutine

#Region "PROPERTIES"
		Private ReadOnly Project As Proyecto
		Private ReadOnly DataSource As Sql.IDataSource
		Private ReadOnly OpenFileCommand As Comando
		Private ReadOnly ExecuteCommand As Comando
		Private ReadOnly DropCommand As Comando

		''' <summary>
		''' Looks the routine up among the project's functions or procedures, first by full name and
		''' then by its EncorchetaSiToca name; the first match wins, and Nothing disables the open
		''' command.
		''' </summary>
		Private ReadOnly Property Instruction As StatementInfo
			Get
				If Routine.IsFunction Then
					Return {Project.BuscarFuncion(Routine.FullName), Project.BuscarFuncion(Routine.RoutineName.EncorchetaSiToca)}.FirstNotNull
				Else
					Return {Project.BuscarProcedimiento(Routine.FullName), Project.BuscarProcedimiento(Routine.RoutineName.EncorchetaSiToca)}.FirstNotNull
				End If
			End Get
		End Property
#End Region

		Public Sub New(p As Proyecto, routine As RoutineInfo, ds As Sql.IDataSource)
			MyBase.New(routine)
			' These lambdas read Project and DataSource only when invoked, so they see the values
			' assigned below.
			OpenFileCommand = New Comando(Literals.Open, Sub() Me.AbrirEnEditor(Instruction), Function() Instruction IsNot Nothing)
			ExecuteCommand = New Comando(Literals.Execute, Sub() Project.ExecutionHandler(DataSource).ExecuteNonQuery($"EXEC {Me.Routine.FullName}"), Function() Not Me.Routine.IsFunction)
			DropCommand = New Comando(Literals.Delete, AddressOf DropRoutine, Nothing) With {.Icono = Recursos.BitmapImage("/Resources/img/16x16/delete2.png")}

			Project = p
			DataSource = ds

			Me.ComandoDobleClick = OpenFileCommand

			If routine.IsFunction Then
				Me.Comandos = {OpenFileCommand, DropCommand}
			Else
				Me.Comandos = {OpenFileCommand, ExecuteCommand, DropCommand}
			End If

			Me.Dropable = True
		End Sub

		Public Sub DropRoutine()
			Project.ExecutionHandler(DataSource).ExecuteNonQuery(Routine.DropSql)
		End Sub


	End Class
End Namespace
