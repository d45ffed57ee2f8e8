''' <summary>
''' Represent the HAVING and QUALIFY clauses of a statement, each wrapping a PredicateList whose
''' Code is prefixed with the keyword. ClausulaHaving and ClausulaQualify turn the list's
''' expressions into their SQL texts, drop any whose SQL is Nothing, and keep the list's TipoUnion.
''' When the config targets SQL, ClausulaHaving also leaves out predicates marked
''' IsQualifyPredicate; other targets keep them.
''' </summary>
Friend Class HavingClause : Inherits ScriptNode
    Friend ReadOnly PredicateList As PredicateList

    Sub New(sl As PredicateList)
        Me.PredicateList = sl
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return "HAVING " & PredicateList.Code(config)
    End Function
    Function ClausulaHaving(config As Config) As ClausulaHaving
        Dim v = (From i In Items Where Not i.IsQualifyPredicate OrElse Not config.IsSql Select ss = i.Code(config).SQL Where ss IsNot Nothing).ToList
        Return New ClausulaHaving(v, PredicateList.TipoUnion)
    End Function

    Public ReadOnly Property Items As IEnumerable(Of Expression)
        Get
            Return PredicateList.Items
        End Get
    End Property


End Class
Friend Class QualifyClause : Inherits ScriptNode
    Friend ReadOnly PredicateList As PredicateList

    Sub New(sl As PredicateList)
        Me.PredicateList = sl
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return "QUALIFY " & PredicateList.Code(config)
    End Function
    Function ClausulaQualify(config As Config) As ClausulaQualify
        Dim v = (From i In Items Select ss = i.Code(config).SQL Where ss IsNot Nothing).ToList
        Return New ClausulaQualify(v, PredicateList.TipoUnion)
    End Function

    Public ReadOnly Property Items As IEnumerable(Of Expression)
        Get
            Return PredicateList.Items
        End Get
    End Property

End Class
