' Runs a sequence of SQL statements in order. Each one is filled with the engine's values through
' ApplyValues and executed as its own ExecuteNonQueryAction. A Code of Nothing fails with
' ArgumentNullException before any statement runs.
Imports Sydadex.Sql

<Sql.SDL("EXECUTE SQL")>
<Category("Ejecución")>
Public Class ExecuteSqlCodeAction
    Inherits EngineAction
    Implements Sql.HiddenFeature

    Public Property Code As IEnumerable(Of Sql.IStatement)

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        If Me.Code Is Nothing Then Throw New ArgumentNullException(Language.Literals.NullRenreVoCodeToExecuteExceptionMessage)
        For Each Sentence As Sql.IStatement In Me.Code
            Dim sentence_to_execute As Sql.IStatement = Sentence.ApplyValues(engine)
            Call New ExecuteNonQueryAction(sentence_to_execute).Execute(engine)
        Next
    End Sub

End Class
