Friend Class TableAlterationAddColumn
    Inherits TableAlteration


    Public Property AddColumn As ICreateColumn

    Public Sub New(name As ICreateColumn)
        AddColumn = name
    End Sub


    Public Overrides Function Name() As String
        Return AddColumn.Name()
    End Function

    Friend Overrides Function Code(config As Config) As SqlString

        Dim columnCode = CType(AddColumn, ScriptNode).Code(config)
        ' The modifier keyword is written inline only when config.IsSql is False. For SQL
        ' Server, the base puts an IF (NOT) EXISTS check before the statement instead.
        If Modifier = CreateModifiers.None Or config.IsSql Then
            Return $"ADD {columnCode}"
        Else
            Return $"ADD {Modifier.DescriptionAttribute} {columnCode}"
        End If
    End Function

    Public Overrides ReadOnly Property IsAddForeignKeyConstraint As Boolean
        Get
            Return AddColumn IsNot Nothing AndAlso AddColumn.IsAddForeignKeyConstraint
        End Get
    End Property

    Private Function alterTableAllAdds(tableName As TableName, config As Config) As IEnumerable(Of SqlString)
        Return MyBase.FullAlterTableCode(tableName, config)
    End Function


    ''' <summary>
    ''' Adds an alter tale column statement when a type definition is added to modify that type
    ''' </summary>
    Public Overrides Iterator Function FullAlterTableCode(tableName As TableName, config As Config) As IEnumerable(Of SqlString)
        Dim adCoColA As ColumnDefinition = TryCast(AddColumn, ColumnDefinition)
        Dim alterColConstra As NullNotNullConstraint = adCoColA?.NullNotNullConstraint
        Dim possibleNotNullInAddColumn As Boolean = alterColConstra IsNot Nothing AndAlso alterColConstra.IsNotNull
        Dim defaultValueNotNullable = adCoColA?.DataType?.DefaultValueNotNullable

        ' A NOT NULL column with a non-nullable type default and no modifier is added in three
        ' steps: add it as NULL, set existing rows to the default, then alter it to NOT NULL.
        ' This way the ADD does not depend on the table being empty.
        If Modifier = CreateModifiers.None AndAlso possibleNotNullInAddColumn AndAlso defaultValueNotNullable IsNot Nothing Then
            ' Add column we are changting to NULL (and after update to NOT NULL)
            alterColConstra.NullRestriction = "NULL"


            ' The shared constraint object reads NULL only while this loop runs, so the ADD
            ' statement is generated with NULL. Restoring it relies on the caller enumerating
            ' past these rows.
            For Each row In alterTableAllAdds(tableName, config)
                Yield row
            Next

            alterColConstra.NullRestriction = "NOT NULL"

            ' Add update column to its default value for lines inserted before the not null column insertion in order to update to null
            Dim columndefaultValueTonotnull As String = Expression.Create(adCoColA.DataType.DefaultValueNotNullable).Code(config)
            Dim colName = adCoColA.Name.EncorchetaSiToca
            ' Every row that existed before the ADD holds NULL in the new column. For example,
            ' a table with 3 rows gets all 3 set to the default.
            Yield $"UPDATE {tableName.Code(config)} SET {colName}={columndefaultValueTonotnull} WHERE {colName} IS NULL;"

            ' Alter column to make it not null
            Yield $"ALTER TABLE {tableName.Code(config)} {$"ALTER COLUMN {CType(AddColumn, ScriptNode).Code(config)}"};"
        Else
            For Each row In alterTableAllAdds(tableName, config)
                Yield row
            Next
        End If

    End Function


End Class
