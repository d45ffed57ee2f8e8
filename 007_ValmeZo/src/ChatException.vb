' Abstract exception base that passes its message and inner exception to SydadexException.
Imports Sydadex.Sql

Public MustInherit Class ChatException
Inherits SydadexException

  Sub New(msg As String, innerException As Exception)
    MyBase.New(msg, innerException)
  End Sub


End Class
