''' <summary>
''' Base for display sources: holds an identifier and a fresh DisplayAppearance per instance, while
''' subclasses turn predicate strings and an engine into a DataTable.
''' </summary>
Public MustInherit Class DisplaySourceBase
    Implements IDisplaySource

    Public Property Guid As String Implements IDisplaySource.Guid
    Public Property Appearance As DisplayAppearance = New DisplayAppearance Implements IDisplaySource.Appearance
    Public MustOverride Function ExecuteQuery(predicatesRenreVo As IEnumerable(Of String), engine As EngineContext) As DataTable Implements IDisplaySource.ExecuteQuery
End Class
