' Generates table-creation SQL text from a schema table. Each constructor picks a source: a ready
' schema table with a target dialect; a reader whose schema table is tagged with the source
' dialect; or a DataTable, which also supplies primary-key columns and foreign keys. CreateTable
' emits one definition per schema row through ColumnsSql and NameAndSqlType. It then appends
' primary-key, unique business-key and foreign-key constraint lines and wraps everything in a
' header taken from the statement kind's description attribute. Without a schema table it throws
' CronoException.
Imports System.Reflection
Imports System.Text
Imports Sydadex.Sql

Public Class CreateTableBuilder
    Private ReadOnly Reader As IDataReader
    Private ReadOnly TableName As IIdentifier
    Private ReadOnly SchemaTable As DataTable
    ''' <summary>
    ''' When True, varchar columns get a COLLATE clause derived from the schema table's locale.
    ''' </summary>
    Public Property AddCollationInfo As Boolean = False
    ''' <summary>
    ''' Set only by the DataTable constructor; NullIfEmpty makes it Nothing for a table without a
    ''' primary key, which suppresses the PRIMARY KEY line.
    ''' </summary>
    Private PkColumns As IEnumerable(Of String)
    Public Property ForiegnKeys As IEnumerable(Of IForeignConstraint)
    ''' <summary>
    ''' Left without a value by the DataTable constructor; ColumnsSql then uses SqlDialect's default
    ''' value.
    ''' </summary>
    Public Property TargetDialect As SqlDialect?

    Friend Sub New(schemaTable As DataTable, tableName As IIdentifier, targetDialect As SqlDialect)
        Me.TableName = tableName
        Me.SchemaTable = schemaTable
        Me.TargetDialect = targetDialect
    End Sub
    Friend Sub New(reader As IDataReader, table As IIdentifier, sourceDialect As SqlDialect, targetDialect As SqlDialect)
        Me.TargetDialect = targetDialect
        Me.TableName = table
        SchemaTable = reader.GetSchemaTable
        ' The schema table is tagged with the source dialect before any column types are read from
        ' its rows.
        SchemaTable.SetSqlDialect(sourceDialect)
        Me.Reader = reader
    End Sub
    Friend Sub New(dataTable As DataTable, tableName As IIdentifier)
        Me.TableName = tableName
        Me.SchemaTable = dataTable.GetSchemaDataTable()
        PkColumns = dataTable.PrimaryKeyColumns.Select(Function(col) col.ColumnName).ToList.NullIfEmpty
        ForiegnKeys = dataTable.DataConstraints.OfType(Of ForeignKeyConstraint).Select(Function(c) New DataTableForeignConstraint(c))
    End Sub

    ''' <summary>
    ''' With no query, no schema column finds a matching IColumn. The output therefore has no
    ''' column-level nullability, UNIQUE, FK or DEFAULT clauses and no business-key constraint. The
    ''' statement kind is fixed to CreateIfNotExists.
    ''' </summary>
    Friend Function CreateTable() As String
        Dim query As ICronoConsulta = Nothing
        ' Create the information object here
        Dim info = New CreateOrTableTableInformation(
            CreateOrTableTableType.CreateIfNotExists, TableName, query
        )
        Return CreateTable(info)
    End Function

    Friend Function CreateTable(info As CreateOrTableTableInformation) As String
        If SchemaTable IsNot Nothing Then
            ' ToList materializes the lazy column iterator so constraint lines can be appended
            ' after all column definitions.
            Dim lines = ColumnsSql(info).ToList
            If PkColumns IsNot Nothing Then
                Dim pk = PkColumns.Select(Function(name) name.EncorchetaSiToca).JoinComma
                lines.Add($"CONSTRAINT [{TableName.TablePrimaryKeyName}] PRIMARY KEY ({pk})")
            End If
            ' The parentheses make both a Nothing info and a Nothing Columns fall back to an empty
            ' sequence; columns whose IsBk is True form one UNIQUE constraint named by
            ' TableBusinessKeyName.
            Dim unique = (info?.Columns).EmptyIfNull.
                Where(Function(c) c.IsBk()).
                Select(Function(c) c.Name.EncorchetaSiToca).ToList
            If Not unique.IsNullOrEmpty Then
                lines.Add($"CONSTRAINT [{TableName.TableBusinessKeyName}] UNIQUE ({unique.JoinComma})")
            End If
            ' ForiegnKeys is Nothing unless the DataTable constructor or a caller sets it; each
            ' constraint renders its own line through RenreVo.
            For Each cFK In ForiegnKeys.EmptyIfNull
                lines.Add(cFK.RenreVo)
            Next

            Dim sb As New Text.StringBuilder
            sb.AppendLine($"{info.CreateOrTableTableType.DescriptionAttribute} {TableName.FullName}(")
            ' Lines are joined with a comma and CRLF, so the last line has no trailing comma, and
            ' the block is indented with Tabulado.
            sb.AppendLine(String.Join("," & vbCrLf, lines).Tabulado)
            sb.AppendLine(")")
            Return sb.ToString
        Else
            Throw New CronoException(Language.Literals.TableStructureIsUnknown)
        End If
    End Function

    ''' <summary>
    ''' Appends parts in a fixed order: name, dialect type, NULL or NOT NULL, UNIQUE, FK text, then
    ''' DEFAULT. When column is Nothing, only name and type are produced.
    ''' </summary>
    Shared Function NameAndSqlType(schemaRow As DataRow, column As IColumn, targetDialect As SqlDialect) As String
        Dim isPk As Boolean = Nothing
        If schemaRow.ContainsColumn("IsKey") AndAlso Not schemaRow.IsNull("IsKey") Then
            isPk = schemaRow.IsNull("IsKey")
        End If
        Dim columnName = schemaRow.GetColumnNameFromSchemaRow
        If isPk Then
            columnName = "#" & columnName.EncorchetaSiToca
        End If
        Dim dataType = schemaRow.DataTypeTypeFromSchemaRow
        Dim fk = column?.ForeignKey
        Dim defaultValue = column?.DefaultValue
        Dim value = $"{columnName.EncorchetaSiToca} {dataType.DialectFullName(targetDialect)}"
        ' A Nothing NullNotNullConstraint adds no nullability keyword at all.
        If column?.NullNotNullConstraint IsNot Nothing Then
            If column.NullNotNullConstraint.IsNotNull Then
                value &= " NOT NULL"
            Else
                value &= " NULL"
            End If
        End If
        ' If(..., False) turns the Nothing produced by a missing column into False.
        If If(column?.IsUnique, False) Then value &= " UNIQUE"
        If fk IsNot Nothing Then
            value &= $" {fk.RenreVo}"
        End If
        If defaultValue IsNot Nothing Then
            value &= $" DEFAULT {defaultValue}"
        End If
        Return value
    End Function
    ''' <summary>
    ''' Maps the table's LocaleId property to a collation name. Any other value, including the zero
    ''' default when the property is missing, yields Nothing, so no COLLATE clause is added.
    ''' </summary>
    Private Shared Function IdentifyCollation(schemaTable As DataTable) As String
        Dim localeId = schemaTable.GetExtendedProperty(Of Integer)(TableExtendeProperties.LocaleId, Nothing) 'LCID = 1033 per MSSQL
        If localeId = 1033 Then
            Return "SQL_Latin1_General_CP1_CI_AS"
        ElseIf localeId = 3082 Then
            Return "Modern_Spanish_CI_AS"
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' For SqlDataReader, the non-public instance method GetLocaleId is invoked by reflection with
    ''' the column's ordinal, and zero is mapped to Nothing by NullIfZero. Any other reader yields
    ''' Nothing.
    ''' </summary>
    Friend Shared Function IdentifyLocaleId(reader As IDataReader, schemaRow As DataRow) As Integer?
        If TypeOf reader Is Microsoft.Data.SqlClient.SqlDataReader Then
            Dim ordinal = CInt(schemaRow("ColumnOrdinal"))
            Return CInt(
                GetType(Microsoft.Data.SqlClient.SqlDataReader).GetMethod("GetLocaleId", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(reader, New Object() {ordinal})
            ).NullIfZero
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Yields one definition per schema row, in schema order. The matching IColumn is the first
    ''' whose name EsEquivalente considers equal to the row's column name.
    ''' </summary>
    Private Iterator Function ColumnsSql(info As CreateOrTableTableInformation) As IEnumerable(Of String)
        Dim dialect As SqlDialect
        If Me.TargetDialect.HasValue Then
            dialect = Me.TargetDialect.Value
        End If
        For Each schemaRow As DataRow In SchemaTable.DataRows
            Dim columnName = schemaRow.GetColumnNameFromSchemaRow
            Dim tableColumn = (info?.Columns).EmptyIfNull.
                Where(Function(c) c.Name.EsEquivalente(columnName)).
                FirstOrDefault()
            Dim dataTypeString = NameAndSqlType(schemaRow, tableColumn, dialect)

            ' IdentifyCollation reads a table-level property, so every varchar column gets the
            ' same collation.
            If AddCollationInfo AndAlso TypeOf schemaRow.DataTypeTypeFromSchemaRow().TypeName Is VarcharTypeName Then
                Dim collation = IdentifyCollation(SchemaTable)
                If collation IsNot Nothing Then
                    dataTypeString &= $" COLLATE {collation}"
                End If
            End If

            Yield dataTypeString
        Next
    End Function


End Class
