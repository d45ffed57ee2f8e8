Namespace Paneles

    ''' <summary>
    ''' The table (or query: RenreVo) whose statistics <see cref="PanelDataTableStatistics"/> shows, and the engine it runs on.
    ''' </summary>
    Public Class PanelDataTableStatisticsOptions
        Public Property TableName As String
        Public Property RenreVo As String
        Public Property EngineContext As EngineContext
    End Class

End Namespace
