''' <summary>
''' Shared white and fully transparent colors, named so that NamedColor's IsWhite and IsTransparent
''' match them.
''' </summary>
Public Class NamedColors
    Public Shared ReadOnly Property White As NamedColor = New NamedColor("White")
    Public Shared ReadOnly Property Transparent As NamedColor = New NamedColor("#00FFFFFF")

    Private Sub New()
    End Sub
End Class
