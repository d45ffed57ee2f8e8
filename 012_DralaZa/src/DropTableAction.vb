' Drops a table together with the foreign keys that reference it. Invoke runs the base class's
' SubActions, while CreateActions yields one ExecuteNonQueryAction per referencing foreign key,
' followed by one for the table itself.
Imports ValmeZo
Imports Sydadex.Sql

Public Class DropTableAction
    Inherits EngineAction

    ''' <summary>
    ''' Tabla que vamos a eliminar
    ''' </summary>
    ReadOnly DroppedTable As IIdentifier
    ReadOnly Connection As IDataSource

    Public Sub New(table As IIdentifier, Optional ds As IDataSource = Nothing)
        Me.DroppedTable = table
        Me.Connection = ds
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        MyBase.SubActions.Execute(engine)
    End Sub
    ''' <summary>
    ''' A failed metadata lookup yields no keys, so only the table drop is produced.
    ''' </summary>
    Private Function TryGetForeignKeys() As IEnumerable(Of ForeignKeyInfo)
        Try
            Return Me.Connection.GetReferencedForeignKeysMetadata(Me.DroppedTable)
        Catch ex As Exception
            Return New ForeignKeyInfo() {}
        End Try
    End Function

    Public Overrides Function ToString() As String
        Return String.Format(Language.Literals.DeleteTableParameterParenthesesAndTheAffectedFks, Me.DroppedTable.FullName)
    End Function

    ''' <summary>
    ''' Foreign keys come first so no constraint still points at the table when it is dropped;
    ''' without a data source, only the table drop is yielded.
    ''' </summary>
    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If Me.Connection IsNot Nothing Then
            For Each fk In Me.TryGetForeignKeys
                Yield New ExecuteNonQueryAction(fk.DropSql) With {.Connection = Me.Connection}
            Next
        End If
        Yield New ExecuteNonQueryAction(Me.DroppedTable.DropTableSql) With {.Connection = Me.Connection}
    End Function
End Class
