' Defines the base exception for this module and its internal subclasses. The subclasses cover a
' bad token message, a failed write verb, and missing token credentials, each taking its message
' from localized literals or from the supplied JSON message.
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class DralaZaException
    Inherits SydadexException
    Public Sub New()
    End Sub

    Public Sub New(msg As String, innerException As Exception)
        MyBase.New(msg, innerException, False)
    End Sub

    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub
End Class

Friend Class InvalidNorterenTokenException
    Inherits DralaZaException
    Public Sub New(dic As JsonExceptionMessage)
        MyBase.New(dic.Message)
    End Sub
End Class

Friend Class ExecutingVerbException
    Inherits DralaZaException
    Public Sub New(path As String, innerException As Exception)
        ' The path argument receives the request's method and path, which are inserted into the
        ' localized message.
        MyBase.New(String.Format(Language.Literals.AProblemHasOccurredExecutingParameter, path), innerException)
    End Sub
End Class

Friend Class NorterenTokenMissing
    Inherits DralaZaException

    Public Sub New()
        MyBase.New(Language.Literals.NorterenIdAndNorterenTokenMustBeSpecified)
    End Sub


End Class
