''' <summary>
''' Constant built from a file name that is read from a string value at construction. Non-SQL code
''' writes FILE_CONTENT plus the serialized name. SQL code reads the file's bytes at that moment and
''' serializes them, and it throws FileNotFoundException if the file is absent.
''' </summary>
Friend Class FileContentValue
	Inherits ConstantValue

	Public Sub New(file As StringValue)
		MyBase.New()
		Me.Filename = CStr(file.Value())
	End Sub

	Private Function Data() As Byte()
		Dim fi As New System.IO.FileInfo(Me.Filename)
		If fi.Exists Then
			Return fi.ReadAllBytes
		Else
			Throw New System.IO.FileNotFoundException("No existe " + Me.Filename)
		End If
	End Function

	Private ReadOnly Filename As String
	Friend Overrides Function Code(config As Config) As SqlString
		If config.IsSql Then
			Return Me.CodeSql(config.Dialect)
		Else
			Return "FILE_CONTENT " + Me.Filename.CronoSerialize
		End If
	End Function

	Public Overrides Function CodeSql(dialect As SqlDialect) As String
		Return Me.Data().CronoSerialize
	End Function
End Class
