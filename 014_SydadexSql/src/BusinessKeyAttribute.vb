''' <summary>
''' Business key. Set to columns included in column or constraints
''' that should not be modified. Typically used only by system (temporal) type columns
''' </summary>
Public Class BusinessKeyAttribute
    Inherits Attribute

    ''' <summary>
    ''' Takes no arguments; the attribute's presence alone marks the column.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
