' Grid view contract that also exposes the DataPanel the grid belongs to.
Imports DorsaVel

Namespace BellaLin
    Public Interface IAnalysisGridView
        Inherits IGridView

        ReadOnly Property Panel As Common.DataPanel

    End Interface
End Namespace
