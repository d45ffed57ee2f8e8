' Two control kinds, with Grid as 0 and TreeView as 1.
Namespace Sydadex.Etl.View

    Public Enum ControlType

        Grid
        TreeView

    End Enum

End Namespace
