''' <summary>
''' Pairs a source file with a line number in it; neither value is checked here.
''' </summary>
Public Class Location

    Public Sub New(file As IO.FileInfo, line As Integer)
        Me.File = file
        Me.LineNumber = line
    End Sub

    Public Property File As IO.FileInfo

    Public Property LineNumber As Integer
End Class
