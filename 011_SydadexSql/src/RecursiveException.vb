''' <summary>
''' Error for recursion problems, with an optional causing exception.
''' </summary>
Public Class RecursiveException
    Inherits SydadexException
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, ex As Exception)
        MyBase.New(message, ex)
    End Sub
End Class
