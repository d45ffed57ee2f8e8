Namespace Sydadex.Etl.View
''' <summary>
''' Default value of this type is zero, which selects Name.
''' </summary>
Public Enum PanelApiServiceEditorViewMode As Integer
    Name = 0
    Path = 1
End Enum
End Namespace
