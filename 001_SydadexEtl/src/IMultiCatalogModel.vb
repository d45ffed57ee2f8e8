Imports ValmeZo

''' <summary>
''' A data model whose tables may be used by several catalogs.
''' </summary>
Public Interface IMultiCatalogModel
    Inherits IDataModel
    ReadOnly Property Catalogs As IEnumerable(Of ICommonCatalog)
End Interface
