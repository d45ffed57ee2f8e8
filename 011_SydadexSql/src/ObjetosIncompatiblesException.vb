''' <summary>
''' Serializable QueryException for incompatible objects, with a fixed default message when no
''' message is given.
''' </summary>
<Serializable()> _
Public Class ObjetosIncompatiblesException
    Inherits QueryException

    Public Sub New(message As String)
        MyBase.new(message)
    End Sub

    Public Sub New()
        MyBase.new("Objetos incompatibles.")
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

End Class
