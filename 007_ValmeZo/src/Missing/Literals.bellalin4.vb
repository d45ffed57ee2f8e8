Namespace Language
''' <summary>
''' Keys BellaLin's report explorer and dashboard properties read; their texts stand in Literals.resx.
''' </summary>
Partial Public Class Literals

    Public Shared ReadOnly Property ShowSheets() As String
        Get
            Return ResourceManager.GetString("ShowSheets", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheBusinessItemLowerCase() As String
        Get
            Return ResourceManager.GetString("TheBusinessItemLowerCase", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property TheCatalogPathCannotBeLeftBlank() As String
        Get
            Return ResourceManager.GetString("TheCatalogPathCannotBeLeftBlank", resourceCulture)
        End Get
    End Property

End Class
End Namespace
