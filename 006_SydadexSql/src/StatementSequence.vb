''' <summary>
''' Statement nodes for transaction control and error raising, each producing its SQL text through
''' Code(config). The transaction statements echo or upper-case the keyword text they were built
''' with. THROW and RAISERROR choose their form based on whether an argument list exists, on
''' config.IsSql, and on how many expressions were given.
''' </summary>
Friend Class StartTransactionStatement
	Inherits SqlStatement

	Private ReadOnly StartOrBeginTransaction As String

	Sub New(n As String)
		MyBase.New(InstructionType.StartTransaction)
		StartOrBeginTransaction = n
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Return StartOrBeginTransaction
	End Function
End Class

Friend Class CommitStatement
	Inherits SqlStatement

	Private ReadOnly Transaction As String
	Sub New(tran As String)
		MyBase.New(InstructionType.Commit)
		Transaction = tran
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		' Trim drops the trailing space when tran is empty: "" gives "COMMIT" and "tran" gives
		' "COMMIT TRAN".
		Return ("COMMIT " & Transaction.ToUpper).Trim
	End Function
End Class

Friend Class RollbackStatement
	Inherits SqlStatement

	Private ReadOnly Transaction As String
	Sub New(tran As String)
		MyBase.New(InstructionType.Rollback)
		Transaction = tran
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		' Same rule as COMMIT: "" gives "ROLLBACK" and "tran" gives "ROLLBACK TRAN".
		Return ("ROLLBACK " & Transaction.ToUpper).Trim
	End Function
End Class

Class ThrowStatement
	Inherits SqlStatement

	Private ReadOnly ThrowArgument As ExpressionList

	Public Shared Function GenericThrow(msg As String, Type As SqlDialect) As String
		Return $"THROW 50001,{msg},1"
	End Function
	Sub New(arg As ExpressionList)
		MyBase.New(InstructionType.Throw)
		ThrowArgument = arg
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Dim tipo = config.ActualDialect                             '   Dialect type
		If ThrowArgument Is Nothing Then
			Return "THROW"
		ElseIf config.IsSql AndAlso ThrowArgument.Nodes.Count = 1 Then
			' A lone message expression on SQL becomes "THROW 50001,<message>,1".
			Return GenericThrow(ThrowArgument.Code(config), tipo)   '   Message only: we insert only the <Message>
		Else
			Return "THROW " & ThrowArgument.Code(config)            '   Standard output (arbitrary number of parameters)
		End If
	End Function

	'   Returns the text of the final message that will be displayed.
	Friend Function Message(config As Config) As String
		' Takes the last expression as the message, e.g. THROW 50001, 'x', 1 yields 'x'. It is
		' Nothing when there is no argument list or the list is empty.
		Dim arg = If(ThrowArgument Is Nothing, Nothing, ThrowArgument.Nodes.LastOrDefault?.Code(config))
		Return arg
	End Function
End Class

Class RaiseStatement
	Inherits SqlStatement

	Private ReadOnly Expr As ExpressionList

	Sub New(v As ExpressionList)
		' Reports the same instruction type as ThrowStatement.
		MyBase.New(InstructionType.Throw)
		Expr = v
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Dim args As String = Nothing
		If Expr Is Nothing Then
			' With no arguments, a default 'Error' message is raised at severity 16, state 1.
			args = "'Error', 16, 1"
		ElseIf config.IsSql AndAlso Expr.Nodes.Count = 1 Then
			' A single expression on SQL gets severity 16 and state 1 appended. Otherwise the
			' expressions are passed through as written.
			args = $"{Expr.Code(config)}, 16, 1"
		Else
			args = Expr.Code(config)
		End If
		Return $"RAISERROR({args})"
	End Function

End Class
