Imports System.Collections.Generic

Class ColumnName
    Inherits ParameterNode
    Friend TieneMarcaBK As Boolean
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Dim l As New List(Of String)
        ' The dialect's BK keyword goes before the name, separated by a space.
        If Me.TieneMarcaBK Then l.Add(config.Dialect.UniqueBkKeywordInName)
        l.Add(FullName)
        Return l.JoinSpace()
    End Function
    Friend Overrides Function Equals(ByVal columnName2 As ParameterNode) As Boolean
        Dim cp As ColumnName = TryCast(columnName2, ColumnName)
        ' Equal only when both the full name and the BK flag match. Any other node type
        ' compares unequal.
        Return cp IsNot Nothing AndAlso cp.FullName = FullName AndAlso cp.TieneMarcaBK = TieneMarcaBK
    End Function
End Class
