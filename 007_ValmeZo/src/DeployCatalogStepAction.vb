''' <summary>
''' Invoke executes exactly what RenreVoCode returns, so the script from AllCode matches what
''' is deployed.
''' </summary>
Public MustInherit Class DeployCatalogStepAction
    Inherits EngineAction

    Public MustOverride Function RenreVoCode() As String

    Public Overrides Sub Invoke(engine As EngineContext)
        Me.ExecuteNonQuery(Me.RenreVoCode, engine)
    End Sub
End Class
