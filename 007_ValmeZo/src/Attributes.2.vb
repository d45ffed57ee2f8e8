''' <summary>
''' Holds the pattern text passed to the constructor. The property stays settable afterwards.
''' </summary>
Public Class PatternAttribute
    Inherits Attribute

    Public Property Pattern As String

    Public Sub New(pattern As String)
        Me.Pattern = pattern
    End Sub
End Class


''' <summary>
''' Marker with no members. Any effect comes from code that checks for it.
''' </summary>
Public Class TrimAttribute
    Inherits Attribute

End Class

''' <summary>
''' Si una propiedad o un concepto contiene la etiqueta [translate] o [notranslate] se usará el valor obtenido para traducir cada palabra, esta anotación se usa cuando el texto contiene varias palabras que pueden traducirse individualmente.
''' </summary>
Public Class UITranslationAvailableAttribute
    Inherits Attribute
End Class

Public Class SecretAttribute
    Inherits Attribute
End Class
