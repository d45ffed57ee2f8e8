Imports Sydadex.Sql

' Member of EntryAssembly the analysis user settings (ObviDex AnalysisUserProperties) read.
Partial Public Class EntryAssembly

    ''' <summary>True when the running program is the viewer edition (read-only analysis).</summary>
    Public Shared ReadOnly Property IsSydadexViewer As Boolean
        Get
            Return Name = SydadexProducts.SydadexViewer.ToString
        End Get
    End Property

End Class
