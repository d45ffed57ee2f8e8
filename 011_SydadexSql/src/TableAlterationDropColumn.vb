''' <summary>
''' Drops a column. Outside PostgreSQL it first yields statements that drop the column's default
''' constraint and its default-named index, then the base ALTER TABLE DROP COLUMN, so that those
''' dependents are gone before the column.
''' </summary>
Friend Class TableAlterationDropColumn
    Inherits TableAlteration

    ''' <summary>
    ''' Name of dropped column 
    ''' </summary>
    Public Property DropColumnName As ColumnName

    Public Sub New(name As ColumnName)
        DropColumnName = name
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString

        Dim ifE As Boolean = Modifier = CreateModifiers.IfExists
        ' IF EXISTS is written inline only when config.IsSql is false. With IfExists on such a
        ' target, this gives DROP COLUMN IF EXISTS followed by the column code.
        Return $"DROP COLUMN {If(Not config.IsSql And ifE, "IF EXISTS ", "")}{DropColumnName.Code(config)}"
    End Function

    Public Overrides Function Name() As String
        ' Gives the bare column name, which the base class puts in its COLUMN_NAME check and
        ' OrReplace drop.
        Return DropColumnName.OnlyColumnName
    End Function


    Private Function alterTableAllDrops(tableName As TableName, config As Config) As IEnumerable(Of SqlString)
        Return MyBase.FullAlterTableCode(tableName, config)
    End Function


    Public Overrides Iterator Function FullAlterTableCode(tableName As TableName, config As Config) _
        As IEnumerable(Of SqlString)
        ' PostgreSQL drops a column's default and its indexes with it.
        If config.ActualDialect = SqlDialect.Postgres Then
            For Each it In alterTableAllDrops(tableName, config)
                Yield it
            Next
            Return
        End If
        Dim dropC = Me.Cast(Of TableAlterationDropColumn)().DropColumnName
        Yield dropC.DropDefaultConstraintCode(config)

        'Drops index by default value for this column
        Dim defInd As String = tableName.GetDefaultIndexName({dropC.OnlyColumnName}, Nothing)
        Dim c = defInd.EncorchetaSiToca
        Yield tableName.DropIndexCode(c, True, config)

        For Each it In alterTableAllDrops(tableName, config)
            Yield it
        Next

    End Function

End Class
