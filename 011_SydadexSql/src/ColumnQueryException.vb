''' <summary>
''' Reports a failure tied to one column, keeping the column name and always setting
''' ShowInnerExceptionMessage so the cause's text is shown.
''' </summary>
Public Class ColumnQueryException
    Inherits SydadexException

    Public ReadOnly Property ColumnName As String
    Friend Sub New(columnName As String, innerException As Exception)
        MyBase.New($"Existe un error en la columna '{columnName}'", innerException)
        ShowInnerExceptionMessage = True
        Me.ColumnName = columnName
    End Sub


End Class
