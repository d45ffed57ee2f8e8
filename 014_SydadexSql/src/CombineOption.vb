''' <summary>
''' Models the option clause of a COMBINE statement. Join and coalesce options are script nodes that
''' render as fixed SQL keywords. CombineOptionList collects them and accepts at most one option of
''' each kind, falling back to FullJoin and Fifo when a kind is absent. Join, JoinType and the
''' rendered text are all derived from those resolved options.
''' </summary>
Friend Enum CombineCoalesceType
	Lifo
	Fifo
End Enum


Friend Class CombineOption
	Inherits ScriptNode
End Class

Friend Class CombineJoinOption
	Inherits CombineOption

	Friend ReadOnly Tipo As CombineJoinType

	Public Sub New(t As CombineJoinType)
		Tipo = t
	End Sub

	''' <summary>
	''' Any enum value outside the four listed throws NotSupportedException instead of emitting
	''' text.
	''' </summary>
	Friend Overrides Function Code(config As Config) As SqlString
		Select Case Tipo
			Case CombineJoinType.FullJoin
				Return "FULL JOIN"
			Case CombineJoinType.InnerJoin
				Return "INNER JOIN"
			Case CombineJoinType.LeftJoin
				Return "LEFT JOIN"
			Case CombineJoinType.UnionAll
				Return "UNION ALL"
			Case Else
				Throw New NotSupportedException
		End Select
	End Function
End Class

Friend Class CombineCoalesceOption
	Inherits CombineOption

	Friend ReadOnly Tipo As CombineCoalesceType

	Public Sub New(t As CombineCoalesceType)
		Tipo = t
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Select Case Tipo
			Case CombineCoalesceType.Lifo
				Return "LIFO"
			Case CombineCoalesceType.Fifo
				Return "FIFO"
			Case Else
				Throw New NotSupportedException
		End Select
	End Function
End Class

Friend Class CombineOptionList
	Inherits ScriptNodeList(Of CombineOption)


	Public Sub New(o As CombineOption)
		MyBase.New(o)
	End Sub
	Public Sub New
	End Sub

	''' <summary>
	''' The keyword comes from JoinOption, so an empty list yields "FULL JOIN"; "INNER JOIN" is
	''' reached only when InnerJoin was given explicitly.
	''' </summary>
	Public Function Join() As String
		If JoinOption() = CombineJoinType.FullJoin Then
			Return "FULL JOIN"
		ElseIf JoinOption() = CombineJoinType.LeftJoin Then
			Return "LEFT JOIN"
		ElseIf JoinOption() = CombineJoinType.UnionAll Then
			Return "UNION ALL"
		Else
			Return "INNER JOIN"
		End If
	End Function

	''' <summary>
	''' UnionAll has no JoinType counterpart here, so it falls through to InnerJoin along with
	''' InnerJoin itself.
	''' </summary>
	Public Function JoinType() As JoinType
		If JoinOption() = CombineJoinType.FullJoin Then
			Return Global.Sydadex.Sql.JoinType.FullJoin
		ElseIf JoinOption() = CombineJoinType.LeftJoin Then
			Return Global.Sydadex.Sql.JoinType.LeftJoin
		Else
			Return Global.Sydadex.Sql.JoinType.InnerJoin
		End If
	End Function

	''' <summary>
	''' Items are filtered by runtime type, so a coalesce option never counts here. Two join options
	''' throw CronoException. For example, a list holding only a Lifo option gives an empty j and
	''' returns FullJoin.
	''' </summary>
	Public Function JoinOption() As CombineJoinType
		Dim j = (From o In Items
				Where TypeOf o Is CombineJoinOption).ToList
		If j.Count > 1 Then Throw New CronoException("Optiones incorrectas en instrucción COMBINE")
		If j.Count = 1 Then Return DirectCast(j.Single, CombineJoinOption).Tipo
		Return CombineJoinType.FullJoin
	End Function

	''' <summary>
	''' Follows the same rule as JoinOption: more than one coalesce option throws, and none defaults
	''' to Fifo.
	''' </summary>
	Public Function CoalesceOption() As CombineCoalesceType
		Dim j = (From o In Items
				Where TypeOf o Is CombineCoalesceOption).ToList
		If j.Count > 1 Then Throw New CronoException("Optiones incorrectas en instrucción COMBINE")
		If j.Count = 1 Then Return DirectCast(j.Single, CombineCoalesceOption).Tipo
		Return CombineCoalesceType.Fifo
	End Function

	''' <summary>
	''' An empty list renders as nothing so no bare "WITH" is emitted; otherwise the base list
	''' rendering is prefixed.
	''' </summary>
	Friend Overrides Function Code(config As Config) As SqlString
		If Items.Count = 0 Then Return ""
		Return "WITH " & MyBase.Code(config)
	End Function
End Class
