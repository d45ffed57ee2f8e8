''' <summary>
''' Predicate shown and edited in a panel or sheet (PredicateBase and its subclasses).
''' </summary>
Public Interface IQueryPredicateBase
    Property Name As String
    ReadOnly Property ReadableString As String
    ReadOnly Property ShortReadableString As String
    Sub NotifySomePropertiesMightHaveChanges(sender As Object, e As EventArgs)
    Function GetToolTip() As String
    Function AppliesTo(sheet As ISheet) As Object
    Sub Delete()
End Interface
