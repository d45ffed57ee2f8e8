' Looks up this message using its property name as the code, falling back to a Spanish default
' text.
Namespace Language
Partial Public Module Literals
    Public ReadOnly Property CubeWithUnknownColumnsExceptionMessage As String
        Get
            Return GetValueByCode(NameOf(CubeWithUnknownColumnsExceptionMessage),
                                  "No fue posible localizar columnas para crear cubos")
        End Get
    End Property
End Module
End Namespace
