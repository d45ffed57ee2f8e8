''' <summary>
''' Parser error, carrying only a message, that can be created only inside this assembly.
''' </summary>
<Serializable()>
Public Class ParserException
    Inherits SydadexException

    Friend Sub New(msg As String)
        MyBase.New(msg)
    End Sub
End Class
