''' <summary>
''' Base for one ALTER TABLE change. Code gives the clause after the table name, and
''' FullAlterTableCode yields the complete statements, guarded according to Modifier.
''' </summary>
Partial Friend MustInherit Class TableAlteration
    Inherits ScriptNode


    ''' <summary>
    ''' The create modifier if exists, replace
    ''' </summary>
    Public Property Modifier As CreateModifiers

    Public Overridable Function Name() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns alter table instruction for transpile to non SQL Server dbs
    ''' </summary>
    Friend Overridable Function AlterTableCode(TableName As TableName, config As Config) As SqlString
        Return $"ALTER TABLE {TableName.Code(config)} {Code(config)};"
    End Function

    Public Overridable ReadOnly Property IsAddForeignKeyConstraint As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns transpiled sql code to other dbs: MySQl, PostgreSlq 
    ''' In MySql if constraint to be droped is defualt this code does drop the constraint and drop once by once references
    ''' and finally drop the (default) index but does not drop the column. (alter table drop column does not works in MySql)
    ''' In Add Column code managed: not null default value is added as null and after insertion of the default values
    ''' is added the not null constraint
    ''' </summary>
    Public Overridable Iterator Function FullAlterTableCode(tableName As TableName, config As Config) As IEnumerable(Of SqlString)

        If config.ActualDialect = SqlDialect.Postgres Then
            For Each s In PostgresAlterTableCode(tableName, config)
                Yield s
            Next
            Return
        End If
        Dim cod = New Text.StringBuilder
        Dim isIfNotExitsts = Modifier = CreateModifiers.IfNotExists
        Dim isIfExists = Modifier = CreateModifiers.IfExists
        Dim isOrReplace = Modifier = CreateModifiers.OrReplace
        ' Constraints are looked up in the constraint views, and everything else in
        ' INFORMATION_SCHEMA.COLUMNS. An added column whose definition is a TableConstraint
        ' counts as a constraint.
        Dim isConstraint = TypeOf Me Is TableAlterationDropConstraint Or (TypeOf Me Is TableAlterationAddColumn AndAlso Me.Cast(Of TableAlterationAddColumn)().AddColumn.Is(Of TableConstraint))
        Dim dropSql As String
        ' OrReplace first yields a separate DROP ... IF EXISTS, then falls through to the
        ' unguarded statement, giving drop then recreate.
        If isOrReplace Then
            Dim tipo = If(isConstraint, "CONSTRAINT", "COLUMN")
            dropSql = $"ALTER TABLE {tableName.Code(config)} DROP {tipo} IF EXISTS [{Me.Name}]"
            For Each row In dropSql.Transpile(Nothing)
                Yield row
            Next

        Else

            If isIfNotExitsts Or isIfExists Then

                If isIfNotExitsts Then
                    cod.Append("IF NOT EXISTS (")
                Else
                    cod.Append("IF EXISTS (")
                End If

                ' The schema filter is added only when the table name has a schema. Without
                ' it, a table of the same name in any schema satisfies the check.
                If Not isConstraint Then
                    cod.Append($"SELECT 1 FROM {tableName.DbPrefix}INFORMATION_SCHEMA.COLUMNS WHERE ")
                    If tableName.HasSchema Then
                        cod.Append($"TABLE_SCHEMA='{tableName.Schema}' AND ")
                    End If
                    cod.AppendLine($"TABLE_NAME='{tableName.Name}' AND COLUMN_NAME='{Name}')")
                Else
                    cod.AppendLine("SELECT 1 FROM (")
                    cod.AppendLine($"SELECT TABLE_SCHEMA, TABLE_NAME, CONSTRAINT_NAME,CONSTRAINT_TYPE from {tableName.DbPrefix}INFORMATION_SCHEMA.TABLE_CONSTRAINTS".Tabulado)
                    ' INFORMATION_SCHEMA.TABLE_CONSTRAINTS does not list SQL Server DEFAULT
                    ' constraints, so they are added with a UNION from
                    ' sys.default_constraints.
                    cod.AppendLine("UNION SELECT schemas.name TABLE_SCHEMA,  tables.name TABLE_NAME, default_constraints.name,'DEFAULT'".Tabulado)
                    cod.AppendLine($"FROM {tableName.DbPrefix}sys.default_constraints".Tabulado)
                    cod.AppendLine($"INNER JOIN {tableName.DbPrefix}sys.all_columns ON all_columns.default_object_id = default_constraints.object_id".Tabulado)
                    cod.AppendLine($"INNER JOIN {tableName.DbPrefix}sys.tables ON all_columns.object_id = tables.object_id".Tabulado)
                    cod.AppendLine($"INNER JOIN {tableName.DbPrefix}sys.schemas ON tables.schema_id = schemas.schema_id".Tabulado)
                    cod.Append(") all_constraints WHERE ")
                    If tableName.HasSchema Then
                        cod.Append($"TABLE_SCHEMA='{tableName.Schema}' AND ")
                    End If
                    cod.AppendLine($"TABLE_NAME='{tableName.Name}' AND CONSTRAINT_NAME='{Name}')")
                End If
            End If
        End If
        ' The guard and the statement are yielded as one string, so the IF covers this single
        ' statement. With no modifier, only the statement is yielded.
        cod.Append(AlterTableCode(tableName, config))
        Yield cod.ToString
    End Function

End Class
