' Runs one SQL statement as a non-query and swaps the engine's connection after a database switch
' or a transaction statement.
Imports ValmeZo
Imports Sydadex.Sql

Friend Class ExecuteInstructionAction
	Inherits EngineAction
	Public Property Instruction As IStatement

	Public Sub New(i As IStatement)
		Instruction = i
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		Dim request = New RenreVoExecutionRequest(Me.Instruction, engine)
		Dim _datasource = engine.Connection
		' A database switch runs on a copy of the connection that has no default database.
		If Instruction.Type = InstructionType.UseDatabase Then _datasource = _datasource.CloneWithoutDefaultDatabase
		MyBase.ExecuteNonQuery(_datasource, request, engine)
		If Instruction.Type.IsIn(InstructionType.UseDatabase, InstructionType.Transact) Then
			' The engine then gets a fresh cloned connection, which is tested before later actions
			' use it.
			engine.Connection = engine.Connection.CloneConnection
			engine.Connection.TestConnection
		End If
	End Sub
	''' <summary>
	''' Procedure creations report their full name, other statements report their main identifier,
	''' and anything else shows "?".
	''' </summary>
	Public ReadOnly Property Name As String
		Get
			If TypeOf Instruction Is ICreateProcedure Then Return Instruction.Cast(Of ICreateProcedure).Name.FullName
			If Instruction.MainIdentifier IsNot Nothing Then Return Instruction.MainIdentifier.Name
			Return "?"
		End Get
	End Property
	Public Overrides Function ToString() As String
		Return Name
	End Function

End Class
