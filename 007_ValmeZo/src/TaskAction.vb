' Wraps a delegate as an engine action: Invoke passes the engine context to the stored delegate,
' and ToString returns the given name.
Imports Sydadex.Sql
Public Class TaskAction
    Inherits EngineAction

    Public Property Name As String

    Public Property Task As Action(Of EngineContext)

    Public Sub New(t As Action(Of EngineContext), name As String)
        Me.Name = name
        Me.Task = t
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Me.Task.Invoke(engine)
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
