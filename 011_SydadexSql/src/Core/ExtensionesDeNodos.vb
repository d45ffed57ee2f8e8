Imports System.Runtime.CompilerServices

''' <summary>
''' Code of the nodes that callers hold through an interface: the object behind it is a node.
''' </summary>
Friend Module ExtensionesDeNodos

    <Extension> Friend Function Code(query As IQueryStatement, config As Config) As SqlString
        Return CType(query, ScriptNode).Code(config)
    End Function

    ''' <summary>
    ''' The name as the dialect writes it (bracketed where needed).
    ''' </summary>
    <Extension> Friend Function SqlCode(identifier As IIdentifier, dialect As SqlDialect) As String
        Return identifier.FullName.EncorchetaConsiderandoPuntos(dialect)
    End Function

    ''' <summary>
    ''' The only statement of type T the instruction holds, or Nothing.
    ''' </summary>
    <Extension> Friend Function SingleInstruction(Of T As Class)(instruction As IInstruccion) As T
        Dim items = instruction.Items.OfType(Of T).ToList
        Return If(items.Count = 1, items.Single, Nothing)
    End Function

    <Extension> Friend Function Code(customSelect As CustomSelect, config As Config) As SqlString
        Return CType(customSelect, ScriptNode).Code(config)
    End Function

    ''' <summary>
    ''' The statements that add to a table what the definition of a column asks beyond its type:
    ''' its default, its index (UNIQUE/NONUNIQUE) and its foreign key.
    ''' </summary>
    <Extension> Friend Iterator Function AllDefinitionsSql(column As IColumn, table As TableName, config As Config) As IEnumerable(Of String)
        Dim def = DefinicionDe(column)
        If def Is Nothing Then Return
        Dim dc = def.DefaultConstraint
        If dc IsNot Nothing Then Yield $"ALTER TABLE {table.Code(config)} ADD {dc.CodeInAlterTable(config)}"
        Dim uc = def.UniqueConstraint
        If uc IsNot Nothing AndAlso Not uc.IsPrimaryKey Then Yield uc.CreateIndexCode(table, config)
        If def.ForeignKey IsNot Nothing Then Yield AddForeignKeySql(def, table, config)
    End Function

    ''' <summary>
    ''' As AllDefinitionsSql, each statement guarded so that it only runs when what it adds is not there.
    ''' </summary>
    <Extension> Friend Iterator Function AllDefinitionsIfNotExistsSql(column As IColumn, table As TableName, config As Config) As IEnumerable(Of String)
        Dim def = DefinicionDe(column)
        If def Is Nothing Then Return
        Dim t = table.Code(config).SQL
        Dim dc = def.DefaultConstraint
        If dc IsNot Nothing Then
            Yield $"IF NOT EXISTS (SELECT 1 FROM sys.default_constraints d WHERE d.parent_object_id = OBJECT_ID('{t}') AND d.parent_column_id = COLUMNPROPERTY(OBJECT_ID('{t}'), '{def.Name.SinCorchetes}', 'ColumnId')){vbCrLf}" &
                  $"ALTER TABLE {t} ADD {dc.CodeInAlterTable(config)}".Tabulado
        End If
        Dim uc = def.UniqueConstraint
        If uc IsNot Nothing AndAlso Not uc.IsPrimaryKey Then
            Dim indice = table.DefaultIndexName(def.Name.SinCorchetes).Replace("'", "''")
            Yield $"IF NOT EXISTS (SELECT 1 FROM sys.indexes WHERE name = '{indice}' AND object_id = OBJECT_ID('{t}')){vbCrLf}" & uc.CreateIndexCode(table, config).Tabulado
        End If
        If def.ForeignKey IsNot Nothing Then
            Dim nombre = def.ForeignKey.Name.Replace("'", "''")
            Yield $"IF OBJECT_ID('{nombre}') IS NULL{vbCrLf}" & AddForeignKeySql(def, table, config).Tabulado
        End If
    End Function

    Private Function DefinicionDe(column As IColumn) As ColumnDefinition
        If TypeOf column Is ColumnDefinition Then Return CType(column, ColumnDefinition)
        Return TryCast(column, Column)?.ColumnDefinition
    End Function

    ''' <summary>
    ''' ALTER TABLE table ADD the foreign key of the column.
    ''' </summary>
    Friend Function AddForeignKeySql(column As ColumnDefinition, table As TableName, config As Config) As String
        Dim fk = CType(column.ForeignKey, ForeignConstraint)
        Return fk.ToTableConstraint(column.Name, table).AlterTableAdd(table, config)
    End Function

End Module

Namespace Codigo

    ''' <summary>
    ''' The SQL of a node. In its own namespace (imported by the project) so that the name does not
    ''' hide the namespace Sql in the code of the nodes (Sql.JoinType...).
    ''' </summary>
    Friend Module ExtensionesDeCodigo

    ''' <summary>
    ''' SQL of the node in the dialect of its transpile context (SQL Server without one). An
    ''' extension, not a member, so that Sql.X inside the nodes still names the namespace.
    ''' </summary>
    <Extension> Friend Function SQL(node As ScriptNode) As String
        Return node.Code(New Config With {.OutputType = CodeType.SQL, .Context = node.TranspileContext})
    End Function

    <Extension> Friend Function SQL(node As ScriptNode, dialect As SqlDialect) As String
        Return node.Code(New Config With {.OutputType = CodeType.SQL, .Context = New SharedContext(dialect) With {.Catalogs = node.TranspileContext?.Catalogs}})
    End Function

    <Extension> Friend Function SQL(node As ScriptNode, config As Config) As String
        Return node.Code(config)
    End Function

    End Module

End Namespace
