''' <summary>
''' Turns a column definition into an ALTER COLUMN change, then adds the unique index and foreign
''' key the definition may carry, which the ALTER COLUMN text itself does not create.
''' </summary>
Friend Class TableAlterationAlterColumn
    Inherits TableAlteration

    Public Property AlterColumn As ColumnDefinition

    Public Sub New(name As ColumnDefinition)
        AlterColumn = name
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return $"ALTER COLUMN {AlterColumn.Code(config)}"
    End Function
    Private Function alterTableAllAlters(tableName As TableName, config As Config) As IEnumerable(Of SqlString)
        Return MyBase.FullAlterTableCode(tableName, config)
    End Function

    Public Overrides Iterator Function FullAlterTableCode(tableName As TableName, config As Config) As IEnumerable(Of SqlString)
        ' The base statements, with any existence guard or Postgres handling, come first, so the
        ' column is changed before its index or key is added.
        For Each row In alterTableAllAlters(tableName, config)
            Yield row
        Next

        Dim uc = AlterColumn.UniqueConstraint
        If uc IsNot Nothing Then
            Yield uc.CreateIndexCode(tableName, config)
        End If
        Dim fk = AlterColumn.ForeignKey
        If fk IsNot Nothing Then

            Yield AddForeignKeySql(AlterColumn, tableName, config)
        End If
    End Function

End Class
