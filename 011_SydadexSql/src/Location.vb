''' <summary>
''' Where a statement starts in its text: the line number (1-based as the parser counts).
''' </summary>
Public Class TextPosition

    Public Sub New()
    End Sub

    Public Sub New(line As Integer)
        Me.LineNumber = line
    End Sub

    Public Property LineNumber As Integer
End Class

''' <summary>
''' Pairs a source file with a line number in it; neither value is checked here.
''' </summary>
Public Class Location
    Inherits TextPosition

    Public Sub New(file As IO.FileInfo, line As Integer)
        MyBase.New(line)
        Me.File = file
    End Sub

    Public Property File As IO.FileInfo

End Class
