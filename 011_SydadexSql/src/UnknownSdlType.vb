Public Class UnknownSdlType
    Inherits SydadexException
    Public Sub New(message As String)
        ' The argument is appended to a fixed prefix, so pass the unrecognized type, not a full
        ' sentence.
        MyBase.New($"Tipo de objeto no reconocido: {message}")
    End Sub
End Class
