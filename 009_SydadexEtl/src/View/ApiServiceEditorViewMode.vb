' Two API service editor view modes: Name is 0, Path is 1.
Namespace Sydadex.Etl.View

    Public Enum ApiServiceEditorViewMode

        Name
        Path

    End Enum

End Namespace
