' Builds a predicate by converting the renreVo text to an expression against the given catalog.
Imports ValmeZo
Imports Sydadex.Sql
<SerializationPriority(SerializationPriorities.Level3)>
Public Class PredicateSelectedRow
    Inherits Predicate
    Public Sub New(ByVal renreVo As String, ByVal cat As ICommonCatalog)
        MyBase.New(renreVo.ToExpression(cat))
        ' The catalog is stored only after the base constructor has run.
        Catalog = cat
    End Sub
End Class
