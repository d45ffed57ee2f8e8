''' <summary>
''' Colección que contiene objetos o IExpression
''' </summary>
Public NotInheritable Class Dictionary
	Inherits StringDictionary(Of Object)
	Implements IEvaluable

	''' <summary>
	''' Clears first, so afterwards this holds only the entries of dic. Passing Nothing leaves
	''' it empty.
	''' </summary>
	Public Sub CopyFrom(ByVal dic As Dictionary)
		Me.Clear()
		If dic IsNot Nothing Then
			For Each key As String In dic.Keys
				Me.Add(key, dic(key))
			Next
		End If
	End Sub

	''' <summary>
	''' Agrega o actualiza el valor de una columna de la fila actual
	''' </summary>
	''' <param name="dc"></param>
	''' <param name="row"></param>
	''' <remarks></remarks>
	Public Sub AddOrUpdate(dc As DataColumn, row As DataRow)
		Me.RemoveIfExists(dc.ColumnName)
		Dim item As Object
		If Not row.IsNull(dc) Then
			item = row(dc)
		Else
			item = DBNull.Value
		End If
		Me.AddOrUpdate(dc.ColumnName, item)
	End Sub

	''' <summary>
	''' Builds a new Dictionary and leaves this one unchanged. IExpression values are replaced
	''' by their evaluated result, and other values are copied as they are.
	''' </summary>
	Friend Function Evaluate(ByVal config As Config) As Object
		Dim dic2 As New Dictionary
		For Each key In Me.Keys
			Dim item = Me(key)
			If TypeOf item Is IExpression Then
				item = CType(item, IExpression).Evaluate(config)
			End If
			dic2.Add(key, item)
		Next
		Return dic2
	End Function
	Private Function IEvaluable_Evaluate(config As Config) As Object Implements IEvaluable.Evaluate
		Return Me.Evaluate(config)
	End Function
End Class
