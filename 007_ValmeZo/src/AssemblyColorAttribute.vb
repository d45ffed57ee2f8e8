''' <summary>
''' Assembly-level attribute holding a NamedColor, built either from a color name or from red, green
''' and blue integer components.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class AssemblyColorAttribute
    Inherits Attribute
    Public ReadOnly Color As NamedColor
    Sub New(name As String)
        Color = New NamedColor() With {
            .Name = name
        }
    End Sub
    Sub New(r As Integer, g As Integer, b As Integer)
        Color = New NamedColor(r, g, b)
    End Sub
End Class
