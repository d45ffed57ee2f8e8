' Wraps a list of SQL statements as one action. CreateActions converts each statement into an
' EngineAction, and Invoke runs those sub-actions with the engine.
Imports Sydadex.Sql

<Sql.SDL("EXECUTE SENTENCES")>
<Category("Ejecución")>
<SerializationPriority(SerializationPriorities.First)>
Public Class ExecuteStatementsAction
    Inherits EngineAction
    Implements Sql.HiddenFeature

    Public Property Sentences As IEnumerable(Of Sql.IStatement)

    Public Sub New()
    End Sub

    Public Sub New(sentences As IEnumerable(Of Sql.IStatement))
        Me.Sentences = sentences
    End Sub

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        Me.SubActions.Execute(engine)
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        ' ToList makes the conversion happen once, here, rather than each time the sequence is
        ' enumerated.
        Return Me.Sentences.Select(Function(stm) stm.ConvertTo(Of EngineAction)()).ToList
    End Function


End Class
