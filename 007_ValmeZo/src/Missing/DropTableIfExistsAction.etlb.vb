Imports Sydadex.Sql

''' <summary>
''' Drops a table of a connected database if it exists, after the foreign keys of other tables that
''' point at it (the database refuses to drop a referenced table).
''' </summary>
Public Class DropTableIfExistsAction
    Inherits EngineAction

    Private ReadOnly Table As TableInfo

    Public Sub New(table As TableInfo)
        Me.Table = table
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim ds = If(Table.DataSource, engine.Connection)
        For Each fk In Table.GetReferencedForeignKeys.ToList
            ExecuteNonQuery(ds, fk.DropSentence, engine)
        Next
        ExecuteNonQuery(ds, Table.Identifier.DropTableIfExistsSql, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return Table.Identifier.DropTableIfExistsSql
    End Function
End Class

''' <summary>
''' Drops a view if it exists.
''' </summary>
Public Class DropViewIfExistsAction
    Inherits EngineAction

    Private ReadOnly View As IIdentifier

    Public Sub New(view As IIdentifier)
        Me.View = view
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        ExecuteNonQuery(View.DropViewIfExistsSql, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return View.DropViewIfExistsSql
    End Function
End Class
