' Builds a query request from an execution action, copying its RenreVo and carrying over only the
' engine's grain-expansion parsing flag.
Imports Sydadex.Sql

Public Class QueryRequest
    Public Property RenreVo As String
    Public Property ParseOptions As ParseOptions

    Public Sub New()
    End Sub

    Public Sub New(req As ExecutionAction, engine As EngineContext)
        RenreVo = req.RenreVo
        ' The `?.` chain gives an empty nullable when engine or its ParseOptions is Nothing, and
        ' that empty value is then passed to ByDefaultFalse.
        Dim allowGrainExpansion = (engine?.ParseOptions?.AllowGrainExpansion).ByDefaultFalse()
        ParseOptions = New ParseOptions With {
            .AllowGrainExpansion = allowGrainExpansion
        }

    End Sub
End Class
