''' <summary>
''' Renders a table reference, optionally with call arguments, followed by its alias. Code builds
''' the reference through TableName and adds the alias with AS only when the parent node is a
''' MergeStm, otherwise with a plain space.
''' </summary>
Friend Class TableIdentifierAsAlias
	Inherits ScriptNode

	Friend ReadOnly TableIdentifier As TableName
	Private ReadOnly ExpressionList As ExpressionList
	Public Property AliasName() As TableAliasName

	Public Sub New(ByVal tableName As TableName)
		Me.New(tableName, CType(Nothing, TableAliasName))
	End Sub

	Public Sub New(ByVal tableName As TableName, ByVal [Alias] As TableAliasName)
		MyClass.New(tableName, Nothing, [Alias])
	End Sub

	Public Sub New(ByVal tableName As TableName, ByVal parameters As ExpressionList, ByVal [Alias] As TableAliasName)
		MyBase.New()
		Me.TableIdentifier = tableName
		Me.ExpressionList = parameters
		AliasName = [Alias]
	End Sub

	Friend Overrides Function Code(ByVal config As Config) As SqlString
		Dim sTabla As String = TableName(config)
		Dim a As SqlString = AliasName?.Code(config)

		If AliasName Is Nothing Then
			Return sTabla
		Else
			' For example, table t with alias x gives t AS x under a MergeStm and t x elsewhere.
			If TypeOf Padre Is MergeStm Then
				Return $"{sTabla} AS {a}"
			Else
				Return $"{sTabla} {a}"
			End If
		End If
       End Function

	Public Function TableName(ByVal config As Config) As String
		Dim dialect As SqlDialect = config.ActualDialect

           ' Without an argument list, the identifier renders through its own Code. With one,
           ' FullName is used instead, giving f() for an empty list and f(1,2) with arguments
           ' rendered for config.ActualDialect.
           If Me.ExpressionList Is Nothing Then
               Return TableIdentifier.Code(config)
           Else
               If Me.ExpressionList.Count = 0 Then
                   Return TableIdentifier.FullName & "()"
               Else
                   Return $"{TableIdentifier.FullName}({ExpressionList.SQL(dialect)})"
               End If
           End If
       End Function

   End Class
