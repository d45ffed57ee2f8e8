' Settings for a RenreVo editor panel: texts, button visibility (both shown by default), a
' validation mode that defaults to Manual, and an optional callback mapping a string to a
' validation result.
Imports ValmeZo

Namespace Paneles
Public Class PanelEditorRenreVoOptions
    Public Property InformationText As String
    Public Property RenreVo As String
    Public Property NameOfCreate As String
    Public Property ValidateCodeType As RenreVoValidationType = RenreVoValidationType.Manual
    Public Property ShowAcceptButton As Boolean = True
    Public Property ShowCancelButton As Boolean = True
    Public Property Validation As Func(Of String, RenreVoValidationResult)
End Class
End Namespace
