' Executes the Items query once, then runs the nested Actions for every returned row with that row
' stacked on the engine. Progress and row counts are logged.
Imports Sydadex.Sql

<SDL("FOR EACH")>
<Category("Programación")>
Public Class ForEachAction
    Inherits EngineAction

    Public Property Items As ISydadexConsulta

    <Content>
    Public Property Actions As IEnumerable(Of EngineAction)

    Public Sub New()
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Both checks run before the query, so a misconfigured loop executes nothing.
        If Items Is Nothing Then Throw New NullReferenceException(Language.Literals.NullForEachItemsExceptionMessage)
        If Actions Is Nothing Then Throw New NullReferenceException(Language.Literals.NullForEachActionsExceptionMessage)

        Me.Logger.WriteLine(Language.Literals.ExecutingTheQuery)
        Dim DT = Items.ExecuteQuery(engine)

        Me.Logger.WriteLine(String.Format(Language.Literals.RowsHaveBeenObtainedParameter, DT.Rows.Count))
        ' The counter is 1-based and only logged; for 3 rows the log shows 1, 2, 3.
        Dim i As Integer = 0
        For Each row As DataRow In DT.Rows
            i = i + 1
            Me.Logger.WriteLine(String.Format(Language.Literals.ExecutingRowParameter, i))
            ' Each row is stacked only while its actions run.
            engine.StackRowAndExecute(row, Sub() Actions.Execute(engine))
        Next
    End Sub
End Class
