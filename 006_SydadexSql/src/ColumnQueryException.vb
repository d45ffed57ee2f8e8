' Wraps a failure on one column as coded error CSQL0204, with the column name filling template
' argument {0} and the inner exception's message shown.
Imports Crono

Public Class ColumnQueryException
	Inherits CodedException

	Private _ColumnName As String
	Public ReadOnly Property ColumnName() As String
		Get
			Return _ColumnName
		End Get
	End Property
	Friend Sub New(columnName As String, innerException As System.Exception)
		MyBase.New("CSQL0204", innerException, {columnName})
		ShowInnerExceptionMessage = True
		_ColumnName = columnName
	End Sub
	
End Class
