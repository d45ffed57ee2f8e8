Imports Sydadex.Sql
Imports System.Runtime.CompilerServices
Imports System.Text

''' <summary>
''' Extension methods to other Type instances
''' </summary>
Public Module ExtensionesDeIForeignKey

    ''' <summary>
    ''' Builds a multi-line readable summary of the key. Labels come from Language.Literals, and the
    ''' source table name is passed in because the key only holds the referenced side.
    ''' </summary>
    <Extension()>
    Public Function Description(ByVal fk As IForeignKey, ByVal originTableName As String) As String
        Dim result As New StringBuilder

        result.AppendLine(fk.SqlDescription)
        result.AppendLine($"{Language.Literals.KeyNameColonParameter} {fk.Name}")
        result.AppendLine()
        result.AppendLine($"{Language.Literals.SourceTableColonParameter} {originTableName}")
        result.AppendLine($"{Language.Literals.DestinationTableColonParameter} {fk.ReferencedTableName}")
        result.AppendLine()
        result.AppendLine($"{Language.Literals.FieldsColon}")
        ' Pairs each column with the referenced column at the same index, so ReferencedColumnNames
        ' needs at least as many entries as ColumnNames. A null ColumnNames gives no field lines.
        For i As Integer = 0 To fk.ColumnNames.EmptyIfNull.Count - 1
            result.AppendLine($"{fk.ColumnNames(i)}{vbTab} <->{vbTab}{fk.ReferencedColumnNames(i)}")
        Next
        result.AppendLine()
        result.AppendLine($"{Language.Literals.SupportsNullsColonParameter} {fk.IsNullable.SydadexSerialize}")
        result.AppendLine($"{Language.Literals.UpdateRuleColonParameter} {fk.UpdateRule}")
        result.AppendLine($"{Language.Literals.DeleteRuleColonParameter} {fk.DeleteRule}")

        Return result.ToString
    End Function

    <Extension()>
    Public Function BackupDatabaseRenreVo(ByVal db As IIdentifier, bakLocation As IO.FileInfo) As String
        ' TO DISK names a path on the database server's file system. INIT overwrites any backup
        ' sets already in that file, and CHECKSUM makes the backup verify page checksums.
        Return $"BACKUP DATABASE {db.FullName} TO DISK='{bakLocation.FullName}' WITH INIT,CHECKSUM".FreeSqlToRenreVo
    End Function

    <Extension()>
    Public Function CreateDatabaseIfNotExistRenreVo(databaseIdentifier As IIdentifier) As String
        Return $"CREATE DATABASE IF NOT EXISTS {databaseIdentifier.FullName}"
    End Function

    <Extension()>
    Public Function SqlDescription(ByVal fk As IForeignKey) As String
        ' Only the constraint name goes through EncorchetaSiToca. Column and referenced table
        ' names are inserted as they are.
        Return $"CONSTRAINT {fk.Name.EncorchetaSiToca} FOREIGN KEY ({fk.ColumnNames.JoinComma}) REFERENCES {fk.ReferencedTableName}({fk.ReferencedColumnNames.JoinComma})"
    End Function

    <Extension()>
    Public Function IsFK(ByVal fks As IEnumerable(Of IForeignKey), ByVal fieldName As String) As Boolean
        ' True only when some key consists of exactly this one column. A field that is only part
        ' of a composite key gives False.
        Return fks.ForeignKeysOf(fieldName).Count > 0
    End Function

    <Extension>
    Public Function ForeignKeysOf(ByVal fks As IEnumerable(Of IForeignKey), ByVal fieldName As String) As IEnumerable(Of IForeignKey)
        Return fks.EmptyIfNull.Where(Function(fk)
                                         ' Checking Count = 1 first keeps Single from throwing on
                                         ' composite or empty keys, and a null ColumnNames counts
                                         ' as empty.
                                         Return fk.ColumnNames.EmptyIfNull.Count = 1 AndAlso fk.ColumnNames.Single.EsEquivalente(fieldName)
                                     End Function)
    End Function

    <Extension>
    Public Function CreateSchemaIfNotExistsSql(ByVal schema As IIdentifier) As String
        ' Uses the identifier's ToString, where DropSchemaSql uses FullName with Encorcheta.
        Return $"CREATE SCHEMA IF NOT EXISTS {schema.ToString.EncorchetaSiToca}"
    End Function

    <Extension>
    Public Function DropSchemaSql(ByVal schema As IIdentifier) As String
        Return $"DROP SCHEMA {schema.FullName.Encorcheta}".NoTranslate
    End Function

    <Extension()>
    Public Function DropForeignKeySql(ByVal table As IIdentifier, constraintName As String) As String
        ' Foreign keys are dropped like any other constraint, by name.
        Return DropConstraintSql(table, constraintName)
    End Function

    <Extension()>
    Public Function DropColumnSql(ByVal table As IIdentifier, columnName As String)
        Return $"ALTER TABLE {table.FullName} DROP COLUMN {columnName.EncorchetaSiToca}"
    End Function

    <Extension()>
    Public Function DropConstraintSql(ByVal table As IIdentifier, constraintName As String) As String
        Return $"ALTER TABLE {table.FullName} DROP CONSTRAINT {constraintName.EncorchetaSiToca}"
    End Function

    <Extension()>
    Public Function DropViewSql(ByVal table As IIdentifier) As String
        Return $"DROP VIEW {table.FullName}"
    End Function

    <Extension()>
    Public Function DropTableSql(ByVal table As IIdentifier) As String
        Return $"DROP TABLE {table.FullName}"
    End Function


    ''' <summary>
    ''' Returns the select all SQL command for the given table, optionally filtered by filter.
    ''' Default filter value is NULL, which means select all.
    ''' </summary>
    <Extension()>
    Public Function SelectAllSql(ByVal table As IIdentifier, Optional ByVal filter As String = Nothing) As String

        ' A Nothing filter means no WHERE clause.
        Dim filterExpression = If(filter Is Nothing, Nothing, filter.ToExpression(Nothing))

        'No filter
        If filterExpression Is Nothing Then Return $"SELECT * FROM {table.FullName}"

        ' Only a predicate may go into WHERE. Any other parsed expression throws.
        If filterExpression.IsPredicate Then
            Return $"SELECT * FROM {table.FullName} WHERE {filterExpression.RenreVo}"
        End If

        Throw New NotExpectedException(Language.Literals.IncorrectFilter)
    End Function

    ''' <summary>
    ''' Genera un SELECT para todas las columnas de la tabla, aplicando COLLATE en las columnas string para coincidir con el esquema destino
    ''' </summary>
    ''' <param name="table">Tabla a seleccionar</param>
    ''' <param name="targetCollation">Collation del esquema destino (por ejemplo 'Modern_Spanish_CI_AS'). Si es Nothing se omite el COLLATE.</param>
    ''' <param name="ds">DataSource para obtener la información de la tabla</param>
    ''' <returns></returns>
    <Extension()>
    Public Function SelectAllSqlWithCollation(ByVal table As IIdentifier, ByVal targetCollation As String, ByVal ds As IDataSource) As String

        'Si no es SQL Server o no se especifica collation, es un select normal
        If targetCollation Is Nothing OrElse Not TypeOf ds Is DatasourceSqlServer Then
            ' Falls back to the plain SELECT * form.
            Return table.SelectAllSql
        End If

        Dim tableInfo = ds.GetTableInfo(table)
        Dim columnas As New List(Of String)

        For Each column In tableInfo.Columns
            ' Column names go through the dialect of ds, not the default one.
            Dim columnName = column.Name.EncorchetaSiToca(ds.Dialect)

            'Si tiene collation, añadir COLLATE
            If column.CollationName IsNot Nothing Then
                columnName = $"{columnName} {columnName} {column.FullSqlType} COLLATE {targetCollation}".NoTranslate
            End If

            ' Columns without a collation name, such as numeric ones, are added as the bare name.
            columnas.Add(columnName)
        Next

        Dim sql As New StringBuilder
        sql.AppendLine("SELECT")
        sql.AppendLine(columnas.JoinCommaLines.TabuladoTalCual)
        sql.AppendLine($"FROM {table.FullName}".NoTranslate)

        Return sql.ToString
    End Function

    ''' <summary>
    ''' Returns an INSERT SQL command getting a row from this table with a select to the given columns.
    ''' </summary>
    ''' <param name="columns">Columns to include in the insert command. By default, all the columns</param>
    ''' <returns></returns>
    <Extension()>
    Public Function InsertIntoRenreVo(ByVal table As IIdentifier, ByVal columns As IEnumerable(Of String)) As String

        Dim selectRow = ExtensionesDeIForeignKey.SelectRow(columns)

        Dim insert As New StringBuilder

        ' No column list follows the table name, so the selected values must match the table's
        ' columns in number and order.
        insert.AppendLine($"INSERT INTO {table.FullName}")
        insert.Append(selectRow)

        Return insert.ToString
    End Function

    ''' <summary>
    ''' Returns a SELECT command selecting the given columns
    ''' </summary>
    ''' <param name="columns">Columns to include in the select command</param>
    ''' <returns></returns>
    Private Function SelectRow(ByVal columns As IEnumerable(Of String)) As String

        Dim result As New StringBuilder
        result.AppendLine("SELECT")
        ' There is no FROM clause, so each entry is an expression and the select yields a single
        ' row.
        result.Append(columns.JoinCommaLines.Tabulado)
        result.Append(";")

        Return result.ToString
    End Function

    ''' <summary>
    ''' Returns an INSERT SQL command getting a row from this table with a select and the given select command.
    ''' </summary>
    ''' <param name="selectRenreVo">RenreVo command to select the row(s) to insert</param>
    ''' <returns></returns>
    <Extension()>
    Public Function InsertIntoRenreVo(ByVal table As IIdentifier, ByVal selectRenreVo As String) As String

        Dim insert As New StringBuilder
        insert.AppendLine($"INSERT INTO {table.FullName}")
        insert.Append(selectRenreVo)

        Return insert.ToString
    End Function

    ''' <summary>
    ''' Without ORDER BY, which rows TOP returns is not defined.
    ''' </summary>
    <Extension()>
    Public Function SelectTopSql(ByVal table As IIdentifier, Optional ByVal limit As Integer = 1000, Optional ByVal filter As String = Nothing) As String

        Dim filterExpression = If(filter Is Nothing, Nothing, filter.ToExpression(Nothing))

        'No filter
        If filterExpression Is Nothing Then Return $"SELECT TOP {limit} * FROM {table.FullName}"

        If filterExpression.IsPredicate Then
            Return $"SELECT TOP {limit} * FROM {table.FullName} WHERE {filterExpression.RenreVo}"
        End If

        Throw New NotExpectedException(Language.Literals.IncorrectFilter)
    End Function

    ''' <summary>
    ''' Optionally filters using the filter expression
    ''' </summary>
    <Extension()>
    Public Function DeleteTableSql(ByVal table As IIdentifier, Optional ByVal filter As String = Nothing) As String

        ' Unlike SelectAllSql, the filter is not checked with IsPredicate, and a Nothing filter
        ' deletes every row.
        Dim filterExpression = If(filter Is Nothing, Nothing, filter.ToExpression(Nothing))

        'Empty table
        Dim result = $"DELETE FROM {table.FullName}".NoTranslate

        'Filter
        If filterExpression IsNot Nothing Then result &= $" WHERE {filterExpression.RenreVo}".NoTranslate

        Return result
    End Function

    ''' <summary>
    ''' Gets the sql command to truncate this table
    ''' </summary>
    <Extension()>
    Public Function TruncateTableSql(ByVal table As IIdentifier) As String
        ' Always affects the whole table. Use DeleteTableSql when a filter is needed.
        Return $"TRUNCATE TABLE {table.FullName}".NoTranslate
    End Function

    <Extension()>
    Public Function DropTableIfExistsSql(ByVal table As IIdentifier) As String
        Return $"DROP TABLE IF EXISTS {table.FullName}"
    End Function

    <Extension()>
    Public Function DropFunctionIfExistsSql(ByVal functionName As IIdentifier) As String
        Return $"DROP FUNCTION IF EXISTS {functionName.FullName}"
    End Function

    <Extension()>
    Public Function DropProcedureIfExistsSql(ByVal procedureName As IIdentifier) As String
        Return $"DROP PROCEDURE IF EXISTS {procedureName.FullName}"
    End Function

    <Extension()>
    Public Function DropFunctionSql(ByVal functionName As IIdentifier) As String
        Return $"DROP FUNCTION {functionName.FullName}"
    End Function

    <Extension()>
    Public Function DropProcedureSql(ByVal procedureName As IIdentifier) As String
        Return $"DROP PROCEDURE {procedureName.FullName}"
    End Function

    <Extension()>
    Public Function SelectCountSql(ByVal table As IIdentifier) As String
        Return $"SELECT count(*) FROM {table.FullName}"
    End Function

    <Extension()>
    Public Function CreatePrimaryKeySql(ByVal table As IIdentifier, ByVal columns As IEnumerable(Of String)) As String
        ' The key is added without a constraint name, so the server generates one. Dropping it
        ' later needs that generated name.
        Return String.Format("ALTER TABLE {0} ADD PRIMARY KEY ({1})", table.FullName, columns.Select(Function(c) c.EncorchetaSiToca).JoinComma)
    End Function

    <Extension()>
    Public Function CreateForeignKeyIfNotExistsSql(ByVal table As IIdentifier, ByVal fk As ForeignKeyInfo) As String

        Dim fieldsThisTable = fk.ColumnNames.Select(Function(c) c.EncorchetaSiToca)
        Dim otraTabla = fk.ReferencedTableIdentifier

        Dim fieldsOtraTabla = fk.ReferencedColumnNames.Select(Function(c) c.EncorchetaSiToca)

        ' Columns are matched by position. The constraint is unnamed, and the referenced table
        ' uses ReferencedTableIdentifier.FullName, where SqlDescription uses ReferencedTableName.
        Return $"ALTER TABLE {table.FullName} ADD IF NOT EXISTS FOREIGN KEY ({fieldsThisTable.JoinComma}) REFERENCES {otraTabla.FullName}({fieldsOtraTabla.JoinComma})"
    End Function

    <Extension()>
    Public Function TableNameForDialect(ByVal table As IIdentifier, sqlDialect As SqlDialect) As String
        ' Each part of the full name is passed through EncorchetaSiToca for the given dialect and
        ' rejoined with dots. A schema.table name yields two parts processed separately.
        Return table.FullName.DividePorPuntosConsiderandoCorchetes.Select(Function(part) part.EncorchetaSiToca(sqlDialect)).Join(".")
    End Function

    ''' <summary>
    ''' Gets the sentence to create this table given the schema of the table
    ''' </summary>
    ''' <param name="tableName">Name of the table to create in the sentence</param>
    ''' <param name="schemaTable">Table describing the schema of the table to create from a select</param>
    ''' <returns></returns>
    <Extension()>
    Public Function CreateTableRenreVo(tableName As IIdentifier, schemaTable As DataTable, targetDialect As SqlDialect) As String
        ' Same as the overload below, but the CREATE TABLE text is built for targetDialect.
        Dim builder As New CreateTableBuilder(schemaTable, tableName, targetDialect)
        Return builder.CreateTable
    End Function

    <Extension()>
    Public Function CreateTableRenreVo(ByVal table As IIdentifier, datatable As DataTable) As String
        Dim builder As New CreateTableBuilder(datatable, table)
        Return builder.CreateTable
    End Function

    <Extension()>
    Public Function DropViewIfExistsSql(ByVal table As IIdentifier) As String
        Return $"DROP VIEW IF EXISTS {table.FullName}"
    End Function

    <Extension()>
    Public Function CreateExtendedPropertyOnColumnSql(ByVal table As IIdentifier, ByVal propertyName As String, ByVal columnName As String) As String
        ' The overload below appends " AS <value>" to this text, so nothing may follow the closing
        ' parenthesis here.
        Return $"CREATE OR REPLACE EXTENDED PROPERTY {propertyName} ON COLUMN {table.FullName}({columnName})".NoTranslate
    End Function

    <Extension()>
    Public Function CreateExtendedPropertyOnColumnSql(ByVal table As IIdentifier, ByVal propertyName As String, ByVal columnName As String, ByVal value As IExpression) As String
        Return $"{CreateExtendedPropertyOnColumnSql(table, propertyName, columnName)} AS {value.SydadexSerialize}"
    End Function

    ''' <summary>
    ''' Gets the sql command to drop this database extended property
    ''' </summary>
    <Extension()>
    Public Function DropExtendedPropertyOnDatabaseSql(ByVal propertyName As IIdentifier) As String
        Return $"DROP EXTENDED PROPERTY {propertyName.FullName} ON DATABASE".NoTranslate
    End Function

    <Extension()>
    Public Function DropExtendedPropertyIfExistsOnTableSql(ByVal tableId As IIdentifier, ByVal propertyName As IIdentifier) As String
        Return $"DROP EXTENDED PROPERTY IF EXISTS {propertyName.FullName}  ON TABLE {tableId.FullName}".NoTranslate
    End Function

    ''' <summary>
    ''' Gets the sql command to create this database extended property.
    ''' The new value will be and empty string
    ''' </summary>
    <Extension()>
    Public Function CreateExtendedPropertyOnDatabaseSql(Of T)(ByVal propertyName As IIdentifier, ByVal value As T) As String
        ' {{0}} leaves a literal {0} in the interpolated string for the helper's String.Format to
        ' fill.
        Return AddVariableDefinitionOnExtendedPropertyCreation($"CREATE OR REPLACE EXTENDED PROPERTY {propertyName.FullName} ON DATABASE AS {{0}}", value)
    End Function


    ''' <summary>
    ''' Gets the sql command to create/update this table extended property.
    ''' </summary>
    <Extension()>
    Public Function CreateExtendedPropertyOnTableSql(Of T)(ByVal table As IIdentifier, ByVal propertyName As String, ByVal value As T) As String
        Return AddVariableDefinitionOnExtendedPropertyCreation($"CREATE OR REPLACE EXTENDED PROPERTY {propertyName} ON TABLE {table.FullName} AS {{0}}", value)
    End Function

    Private Function AddVariableDefinitionOnExtendedPropertyCreation(Of T)(ByVal createPropertyPattern As String, ByVal value As T) As String

        Dim variableName As String
        Dim variableDefinition As String
        Dim variableValue As String

        'DateTime cannot be VARCHAR to avoid implicit conversions from US format on next step
        If TypeOf value Is DateTime OrElse TypeOf value Is DateTimeOffset Then

            ' The declared type and the CAST target both come from the runtime type of value, so
            ' DateTime and DateTimeOffset each get their own SQL type.
            Dim dateVariableType = value.GetType.SqlServerType
            Dim sqlDateSerialization = value.DateIso8601.SydadexSerialize

            Dim dateVariableDefinition = $"DECLARE @dateVariable {dateVariableType}=CAST({sqlDateSerialization} AS {dateVariableType});".NoTranslate
            ' BEGIN ... END keeps the DECLARE and the property statement together, so the variable
            ' is in scope when the statement uses it.
            variableDefinition = "BEGIN " & dateVariableDefinition & " {0} END".NoTranslate

            variableName = "@dateVariable"

        ElseIf TypeOf value Is Boolean Then

            Dim boolVariableDefinition = $"DECLARE @boolVariable bit={value.SydadexSerialize};".NoTranslate
            variableDefinition = "BEGIN " & boolVariableDefinition & " {0} END".NoTranslate

            variableName = "@boolVariable"

        ElseIf value Is Nothing Then
            ' Nothing becomes the literal NULL, with no variable block.
            variableDefinition = "{0}"

            variableName = "NULL"
        ElseIf TypeOf value Is IExpression Then
            Throw New NotImplementedException
        Else
            variableDefinition = "{0}"

            ' Any other type is written inline as its serialized text.
            variableName = value.SydadexSerialize
        End If

        ' The pattern must be filled before it is wrapped, because the wrapping format receives
        ' the finished statement as its argument.
        variableValue = String.Format(createPropertyPattern, variableName)

        Return String.Format(variableDefinition, variableValue)
    End Function

    ''' <summary>
    ''' Gets the sql command to create get the table extended property but only for this column name
    ''' </summary>
    <Extension()>
    Public Function SelectExtendedPropertyOnTableSql(ByVal table As IIdentifier, ByVal propertyName As String) As String

        Dim sql As New StringBuilder

        sql.AppendLine("SELECT extendedpropertyvalue".NoTranslate)
        sql.AppendLine("FROM sydadex.table_extended_properties".NoTranslate)
        sql.AppendLine($"WHERE extendedpropertyname='{propertyName}'")
        sql.AppendLine($"AND schemaname='{table.Schema}'".NoTranslate)
        sql.AppendLine($"AND tablename='{table.Name}'".NoTranslate)

        Return sql.ToString.EnUnaLinea
    End Function

    ''' <summary>
    ''' Gets the sql command to list all the extended properties for this table
    ''' </summary>
    <Extension()>
    Public Function SelectAllExtendedPropertiesOnTableSql(ByVal table As IIdentifier) As String

        Dim sql As New StringBuilder

        sql.AppendLine("SELECT *".NoTranslate)
        sql.AppendLine("FROM sydadex.table_extended_properties".NoTranslate)
        sql.AppendLine($"WHERE schemaname='{table.Schema}'".NoTranslate)
        sql.AppendLine($"AND tablename='{table.Name}'".NoTranslate)

        Return sql.ToString.EnUnaLinea
    End Function

    ''' <summary>
    ''' Gets the sql command to list all the extended properties for this table columns
    ''' </summary>
    <Extension()>
    Public Function SelectAllColumnsExtendedPropertiesOnTableSql(ByVal table As IIdentifier) As String

        Dim sql As New StringBuilder

        sql.AppendLine("SELECT *".NoTranslate)
        sql.AppendLine("FROM sydadex.column_extended_properties".NoTranslate)
        sql.AppendLine($"WHERE schemaname='{table.Schema}'".NoTranslate)
        sql.AppendLine($"AND tablename='{table.Name}'".NoTranslate)

        Return sql.ToString.EnUnaLinea
    End Function

    <Extension()>
    Public Function ExecuteProcedureSql(ByVal procedureName As IIdentifier) As String
        Return $"EXEC {procedureName.FullName}".NoTranslate
    End Function


    ''' <summary>
    ''' Gets the table information for this table if possible.
    ''' Otherwise, it returns nothing
    ''' </summary>
    <Extension()>
    Public Function TryTableInfo(ByVal table As IIdentifier, ds As IDataSource) As TableInfo

        Return [Try](Of TableInfo)(Function() ds.GetTableInfo(table), Nothing)
    End Function

    ''' <summary>
    ''' Gets the foreign key information of the column name for this table
    ''' </summary>
    <Extension()>
    Public Function TryForeignKeysInfoOfColumn(ByVal table As IIdentifier, ByVal columnName As String, ds As IDataSource) As List(Of ForeignKeyInfo)
        ' The parentheses end the ?. chain, so a failed lookup gives Nothing and EmptyIfNull turns
        ' it into an empty list. Unlike ForeignKeysOf, this also matches composite keys that
        ' contain the column, using ContainsInsensitive.
        Return (table.TryTableInfo(ds)?.ForeignKeys).EmptyIfNull.Where(Function(fk) fk.ColumnNames.ContainsInsensitive(columnName)).ToList
    End Function

    ''' <summary>
    ''' Gets the SQL of the latest 100 logs of the sydadex procedure delivered to this sydadex table
    ''' </summary>
    <Extension()>
    Public Function LastLogsSql(ByVal table As IIdentifier) As String
        Return table.DefaultLoadProcedureNameIdentifier.FullName.LastLogsSql
    End Function



#Region "Acceso a datos. Ops"
    ''' <summary>
    ''' Executes the SqlSelectAll(filter) command and returns the result
    ''' </summary>
    ''' <param name="filter">SqlFilter</param>
    ''' <param name="engine">Database to execute the query</param>
    <Extension()>
    Public Function ExecuteQuery(ByVal table As IIdentifier, ByVal filter As String, ByVal engine As EngineContext) As DataTable
        ' The filter follows SelectAllSql's rules: a non-predicate throws before anything is
        ' executed.
        Return table.SelectAllSql(filter).ExecuteQuery(engine)
    End Function

    ''' <summary>
    ''' Executes the SqlSelectAll(filter) command and returns the result
    ''' </summary>
    ''' <param name="filter">SqlFilter</param>
    ''' <param name="ds">Database to execute the query</param>
    <Extension()>
    Public Function ExecuteQuery(ByVal table As IIdentifier, ByVal filter As String, ByVal ds As IDataSource) As DataTable
        Dim sentence = table.SelectAllSql(filter)

        Return ds.ExecuteQuery(sentence)
    End Function

    ''' <summary>
    ''' Executes the SqlInsertInto(columns) command
    ''' </summary>
    ''' <param name="columns">Columns names to insert in the insert into command</param>
    ''' <param name="engine">Database to execute the insert command</param>
    <Extension()>
    Public Sub InsertInto(ByVal table As IIdentifier, ByVal columns As IEnumerable(Of String), ByVal engine As EngineContext)
        ' The column values must match the table's column order, because the INSERT has no column
        ' list.
        table.InsertIntoRenreVo(columns).ExecuteNonQuery(engine)
    End Sub

    ''' <summary>
    ''' Optional filter using the filter argument
    ''' </summary>
    <Extension()>
    Public Sub Delete(ByVal table As IIdentifier, ByVal filter As String, ByVal engine As EngineContext)
        ' A Nothing filter deletes every row of the table.
        table.DeleteTableSql(filter).ExecuteNonQuery(engine)
    End Sub
#End Region

End Module
