Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IExpressionParent
    Property Catalog As ICommonCatalog
    Property ParameterDependent As IParameterDependent
End Interface
