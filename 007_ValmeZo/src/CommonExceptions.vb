' Two exceptions derived from SydadexException: one formats a localized message around the missing
' catalog name, the other passes its message through.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class CatalogNotFoundException
    Inherits SydadexException

    Public Sub New(catalogName As String)
        MyBase.New(String.Format(Literals.CatalogNotFoundParameterBetweenParentheses, catalogName))
    End Sub
End Class

Public Class CommonNorterenException
    Inherits SydadexException

    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub

End Class
