Imports Sydadex.Sql

' Settings files of the analysis program (ObviDex AnalysisUserProperties): the viewer edition keeps its own.
Partial Public Class Files

    Public Shared ReadOnly Property AnalysisConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("analysis.userdata")
        End Get
    End Property

    Public Shared ReadOnly Property AnalysisViewerConfiguration As IO.FileInfo
        Get
            Return SydadexDirectories.ConfigurationDirectory.Combine("analysis-viewer.userdata")
        End Get
    End Property

End Class
