Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IServable
    Property Authorizations As IEnumerable(Of IAuthorization)
End Interface
