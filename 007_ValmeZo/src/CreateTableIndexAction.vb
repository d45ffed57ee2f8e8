''' <summary>
''' Builds and runs a CREATE INDEX or CREATE UNIQUE INDEX statement for a single table column, and
''' ToString returns the same statement text that Invoke executes.
''' </summary>
Public Class CreateTableIndexAction
    Inherits EngineAction

    Private ReadOnly Table As Sql.IIdentifier
    Private ReadOnly ColumnName As String
    Private ReadOnly IsUnique As Boolean

    Public Sub New(ByVal table As Sql.IIdentifier, ByVal columnName As String, ByVal isUnique As Boolean)
        Me.Table = table
        Me.ColumnName = columnName
        Me.IsUnique = isUnique
    End Sub


    Public Function CreateSentence() As String
        ' The column name passes through EncorchetaSiToca, while the table is written as its
        ' FullName; a unique index on table T gives CREATE UNIQUE INDEX ON <T.FullName>(<column>),
        ' with no index name.
        Dim columnNameEncorchetadoSiToca = Me.ColumnName.EncorchetaSiToca
        Dim result As String
        If Me.IsUnique Then
            result = String.Format("CREATE UNIQUE INDEX ON {0}({1})", Me.Table.FullName, columnNameEncorchetadoSiToca)
        Else
            result = String.Format("CREATE INDEX ON {0}({1})", Me.Table.FullName, columnNameEncorchetadoSiToca)
        End If

        Return result
    End Function

    Public Overrides Sub Invoke(engine As EngineContext)
        Me.ExecuteNonQuery(Me.CreateSentence, engine)
    End Sub

    Public Overrides Function ToString() As String
        Return CreateSentence()
    End Function
End Class
