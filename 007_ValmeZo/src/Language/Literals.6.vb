' Supplies the fixed English message thrown when a cube item matches no full-join column.
Namespace Language
Partial Public Class Literals

    Public Shared ReadOnly Property CubeWithUnknownColumnsExceptionMessage As String
        Get
            Return "There are columns in dimensions that are not in the cube context."
        End Get
    End Property
End Class
End Namespace
