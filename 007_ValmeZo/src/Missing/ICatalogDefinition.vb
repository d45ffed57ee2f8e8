Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICatalogDefinition
    Inherits IFileDefinition
    ReadOnly Property Localizator As String
    Property Items As IEnumerable(Of ICatalogDefinition)
    Property Name As String
End Interface
