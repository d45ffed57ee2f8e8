' Runs a job stored at File. CreateActions deserializes the file into one engine action, which
' becomes the only sub-action, and Invoke executes it with the given engine.
Imports Sydadex.Sql

<Sql.SDL("EXECUTE JOB")>
<Category("Ejecución")>
Public Class ExecuteJobAction
    Inherits EngineAction
    Implements Sql.HiddenFeature

    Public Property File() As FileLocation

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        Me.SubActions.Execute(engine)
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(Language.Literals.ExecuteParameterBetweenQuotes, Me.File.Name)
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        Yield Me.File.SydadexDeserialize(Of EngineAction)
    End Function
End Class
