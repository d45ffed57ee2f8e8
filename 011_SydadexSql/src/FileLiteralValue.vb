''' <summary>
''' Value for a file named by a string literal, resolved against a base directory each time File is
''' called. Evaluate and Value both return that FileInfo. ReadAllText downloads the content instead
''' when the name is a valid absolute URI. Code emits FILE with the serialized full name, or only
''' the literal text when DetectedLocationType is set. The value counts as a constant with no
''' subexpressions.
''' </summary>
Friend Class FileLiteralValue
	Inherits Value

	Public Property DetectedLocationType As Boolean = False
	Public Property StringValue As StringValue
	Public Property BaseDirectory As GenericPathString

	Public Sub New(name As StringValue, base As GenericPathString)
		Me.StringValue = name
		Me.BaseDirectory = base
	End Sub
	Friend Overrides Function Evaluate(config As Config) As Object
		Return Me.File
	End Function

	Friend Function File() As System.IO.FileInfo
		Return Me.StringValue.Cadena.ToFileInfo(Me.BaseDirectory)
	End Function

	Friend Function ReadAllText() As String
		Dim pathname = Me.StringValue.Cadena
		If pathname.IsValidAbsoluteUri Then
			Return pathname.ToUri.DownloadString(0)
		End If
		Return Me.File.ReadAllText
	End Function

	Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
		Return New Expression() {}
	End Function

	Friend Overrides Function Code(config As Config) As SqlString
		Dim txt = Me.StringValue.ToString.TrimCrLf
		If Me.DetectedLocationType Then Return txt

		Return String.Format("FILE {0}", Me.File.FullNiceName.CronoSerialize)
	End Function

	Public Overrides Function Value() As Object
		Return Me.File
	End Function


	Public Overrides Function ToString() As String
		Return Me.SQL
	End Function

	Public Overrides Function EsConstante() As Boolean
		Return True
	End Function
End Class
