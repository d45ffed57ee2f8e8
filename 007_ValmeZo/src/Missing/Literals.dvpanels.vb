Namespace Language
''' <summary>
''' Keys the DorsaVel panels read; their texts stand in Literals.resx.
''' </summary>
Partial Public Class Literals

    Public Shared ReadOnly Property ACalendarMustBeSelected() As String
        Get
            Return ResourceManager.GetString("ACalendarMustBeSelected", resourceCulture)
        End Get
    End Property

End Class
End Namespace
