''' <summary>
''' An ALTER TABLE in PostgreSQL: IF [NOT] EXISTS guards become a DO block over
''' information_schema, OR REPLACE drops with PostgreSQL's own IF EXISTS first.
''' </summary>
Partial Friend MustInherit Class TableAlteration

    ''' <summary>
    ''' Yields the PostgreSQL form: the plain ALTER TABLE, after a drop or inside a guard, chosen by
    ''' Modifier.
    ''' </summary>
    Private Iterator Function PostgresAlterTableCode(tableName As TableName, config As Config) As IEnumerable(Of SqlString)
        ' Picks CONSTRAINT over COLUMN and table_constraints over columns.
        Dim isConstraint = TypeOf Me Is TableAlterationDropConstraint Or (TypeOf Me Is TableAlterationAddColumn AndAlso Me.Cast(Of TableAlterationAddColumn)().AddColumn.Is(Of TableConstraint))
        Dim statement = AlterTableCode(tableName, config).SQL
        Select Case Modifier
            Case CreateModifiers.OrReplace
                ' The drop comes first so the re-add meets no existing item of that name.
                Yield $"ALTER TABLE {tableName.Code(config)} DROP {If(isConstraint, "CONSTRAINT", "COLUMN")} IF EXISTS {Name.EncorchetaSiToca(SqlDialect.Postgres)}"
                Yield statement
            Case CreateModifiers.IfNotExists, CreateModifiers.IfExists
                Dim view = If(isConstraint, "table_constraints", "columns")
                Dim nameColumn = If(isConstraint, "constraint_name", "column_name")
                Dim where As New List(Of String)
                ' Without a schema, a table of that name in any schema matches; lower() makes the
                ' match case-insensitive.
                If tableName.HasSchema Then where.Add($"lower(table_schema) = lower('{tableName.Schema}')")
                where.Add($"lower(table_name) = lower('{tableName.Name}')")
                where.Add($"lower({nameColumn}) = lower('{Name()}')")
                Dim test = If(Modifier = CreateModifiers.IfNotExists, "NOT EXISTS", "EXISTS")
                ' E.g. IfNotExists adding Qty to Orders runs only when columns has no Qty row for
                ' Orders.
                Yield $"DO $$ BEGIN IF {test} (SELECT 1 FROM information_schema.{view} WHERE {String.Join(" AND ", where)}) THEN {statement} END IF; END $$"
            Case Else
                Yield statement
        End Select
    End Function

End Class
