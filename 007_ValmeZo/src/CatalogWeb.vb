' Wraps a catalog as a serializable object with its name, guid, source URI and top-level business
' items converted for the web.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

<SDL("CATALOG WEB")>
Public Class CatalogWeb
    Public Property Uri As Uri
    Public Property Name As String
    Public Property Guid As String
    Public Property Items As IEnumerable(Of BusinessItemWeb)

    Sub New()
    End Sub

    Sub New(cat As ICatalog, uri As Uri)
        Me.Name = cat.Name
        Me.Guid = cat.Guid
        Me.Uri = uri
        ' Uri is assigned before this line because each BusinessItemWeb reads cat.Uri while it is
        ' being built.
        Me.Items = cat.Items.Select(Function(i) New BusinessItemWeb(i, Me)).ToList
    End Sub

    Sub New(cat As ICatalog)
        Me.New(cat, Nothing)
    End Sub
End Class
