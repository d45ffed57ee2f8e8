''' <summary>
''' Editor views for a predicate; Auto is 0 and so is the default value.
''' </summary>
<Serializable> Public Enum PredicateEditView
    Auto
    SimpleSelection
    MultipleSelection
    AdvancedOperators
    Subquery
    PredicateSelector
    AdvancedFormula
End Enum
