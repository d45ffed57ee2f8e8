' Drops a set of tables by first dropping each foreign key that GetReferencedForeignKeys returns
' for any of the tables, then dropping every table, with each statement run separately through the
' engine.
Imports ValmeZo

Public Class DropMultipleTablesAction
    Inherits EngineAction
    Private Readonly TableList As IEnumerable(Of TableInfo)

    Public Sub New(tables As IEnumerable(Of TableInfo))
        Me.TableList = tables
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        For Each action In SubActions()
            engine.Execute(action)
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(ValmeZo.Language.Literals.DeleteParameterTables, TableList.Count)
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' All foreign keys are collected before any drop is yielded; removing them first lets
        ' referenced tables be dropped regardless of the order of TableList.
        Dim fk = Me.TableList.SelectMany(Function(t) t.GetReferencedForeignKeys).ToList
        For Each f In fk
            Yield New ExecuteNonQueryAction(f.DropSentence, Nothing)
        Next
        For Each t In TableList
            Yield New ExecuteNonQueryAction(t.DropSql, Nothing)
        Next
    End Function
End Class
