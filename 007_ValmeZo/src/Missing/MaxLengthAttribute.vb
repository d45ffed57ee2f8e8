''' <summary>
''' The longest text a property (or every text property of a class) may hold; read by
''' ExtensionesDeType.MaxLength to size its column.
''' </summary>
<AttributeUsage(AttributeTargets.Property Or AttributeTargets.Class)>
Public Class MaxLengthAttribute
    Inherits Attribute

    ''' <summary>No limit (the longest text the database holds).</summary>
    Public Sub New()
    End Sub

    Public Sub New(maxLength As Integer)
        Me.MaxLength = maxLength
    End Sub

    Public ReadOnly Property MaxLength As Integer?

End Class
