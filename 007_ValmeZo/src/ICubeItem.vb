' Node in a cube's item tree: a named expression whose Subitems are nested items of the same type.
Imports System.Collections.Generic
Imports Sydadex.Sql

Public Interface ICubeItem
    Property Guid As String
    Property Name As String
    Property AutomaticName As Boolean
    Property Expression As Sql.IExpression
    Property Subitems As List(Of ICubeItem)
End Interface
