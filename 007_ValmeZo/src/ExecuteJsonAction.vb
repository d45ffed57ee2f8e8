' Runs a single JSON statement against the engine's connection and keeps the resulting JsonNode in
' Result. ExecuteSydadexEtlCodeAction reads that result after the action has run.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Nodes
Imports Sydadex.Sql

Public Class ExecuteJsonAction
    Inherits EngineAction

    Friend ReadOnly Statement As IJsonStatement
    Friend Property Result As JsonNode

    Public Sub New(ByVal query As IJsonStatement)
        Statement = query
    End Sub
    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        Dim TranspileContext As New Sql.TranspileContext With {.EngineContext = engine, .Connection = engine.Connection}

        Me.Result = Me.Statement.ExecuteJson(TranspileContext)
    End Sub
End Class
