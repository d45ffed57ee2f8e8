''' <summary>
''' Indentation error at the given line number, with a fixed message and no inner exception.
''' </summary>
Public Class IdentationException
    Inherits CompactedParserException

    Public Sub New(lineNumber As Integer)
        MyBase.New("Identación incorrecta", lineNumber)
    End Sub

End Class
