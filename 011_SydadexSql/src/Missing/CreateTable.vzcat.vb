''' <summary>
''' CREATE OR ALTER TABLE (the form the catalog deploy and the entities' databases write) in SQL: it
''' creates the table when the connection lacks it, and adds the columns it lacks when it exists.
''' </summary>
Partial Friend Class CreateTable

    Friend Overrides Function Codes(config As Config) As IEnumerable(Of SqlString)
        ' PostgreSQL adds several columns with one ADD each.
        If TipoCreateTable = CreateTableType.OnlyAlter AndAlso config.IsSql AndAlso config.ActualDialect = SqlDialect.Postgres Then
            Dim adds = CreateColumnList.Items.Select(Function(c) "ADD " & CType(c, ScriptNode).Code(config).SQL)
            Return New SqlString() {New SqlString($"ALTER TABLE {TableName.Code(config)} {String.Join(", ", adds)}")}
        End If
        If TipoCreateTable <> CreateTableType.CreateOrAlter OrElse Not config.IsSql OrElse AsSelect IsNot Nothing Then Return MyBase.Codes(config)
        Dim renreVo As New Config With {.OutputType = CodeType.RenreVo}
        Dim name = TableName.Code(renreVo).SQL
        Dim existing As List(Of String) = Nothing
        If Not TryExistingColumns(name, config, existing) Then Return MyBase.Codes(config)
        Dim columnsCode = Function(items As IEnumerable(Of ICreateColumn)) String.Join(", ", items.Select(Function(c) c.CodeEnCreateTable(renreVo)))
        Dim statement As String
        If existing Is Nothing Then
            statement = $"CREATE TABLE {name} ({columnsCode(CreateColumnList.Items)})"
        Else
            Dim missing = Columns.Where(Function(c) Not existing.Any(Function(e) e.EsEquivalente(c.Name.SinCorchetes))).ToList
            If missing.Count = 0 Then Return New SqlString() {}
            statement = $"ALTER TABLE {name} ({columnsCode(missing)})"
        End If
        Return statement.Transpile(config.Context).Select(Function(s) New SqlString(s)).ToList
    End Function

    ''' <summary>
    ''' The columns the table has on the connection of the context (Nothing when it has no such
    ''' table), read by the program that runs the statements; False when there is no connection or
    ''' no such program to ask.
    ''' </summary>
    Private Shared Function TryExistingColumns(name As String, config As Config, ByRef existing As List(Of String)) As Boolean
        Dim context = Global.Sydadex.Sql.TranspileContext.Of(config.Context)
        Dim dynamic = CurrentDomain.CreateConcreteType(Of IRenreVoDynamic)
        If context?.Connection Is Nothing OrElse dynamic Is Nothing Then Return False
        Try
            Dim query = TryCast($"SELECT * FROM {name}".ToInstruction, IStatement)
            existing = dynamic.GetColumns(query, context).EmptyIfNull.Select(Function(c) c.Name).ToList
        Catch ex As Exception
            existing = Nothing
        End Try
        Return True
    End Function

End Class
