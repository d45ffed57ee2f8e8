' Extension methods for DataRow, DataColumn and DataTable that read cells as formatted text, SQL
' literals or typed values, match rows against column/value pairs, and copy cells into object
' properties by reflection. Schema work is a chain: SqlType and NameAndSqlType call GetSchemaRow,
' which looks up the column in the table from GetSchemaDataTable. DataTypeTypeFromSchemaRow then
' turns that schema row into a type from its dialect, name, size, precision and scale. Rows reach
' their DataRowView by scanning the table's DefaultView.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeDataRow

    ''' <summary>
    ''' Column names of a schema table, which has one row per column, as
    ''' DataTableReader.GetSchemaTable builds it; ColumnName is Friend so the rest of the assembly
    ''' can read schema rows too.
    ''' </summary>
    Friend Const SchemaColumnName As String = "ColumnName"
    Private Const SchemaDataTypeName As String = "DataTypeName"
    Private Const SchemaProviderType As String = "ProviderType"
    Private Const SchemaColumnSize As String = "ColumnSize"
    Private Const SchemaNumericPrecision As String = "NumericPrecision"
    Private Const SchemaNumericScale As String = "NumericScale"

    <Extension()>
    Public Function ColumnNames(row As DataRow) As IEnumerable(Of String)
        Return row.Table.ColumnNames
    End Function

    <Extension()>
    Public Function ToInvariant(row As DataRow, dc As DataColumn,
                                Optional culture As CultureInfo = Nothing) As String
        ' A DBNull cell gives an empty string instead of being passed to the formatter.
        Return If(row.IsNull(dc), String.Empty, NeutralForm.FormatNeutral(row(dc), culture))
    End Function

    <Extension()>
    Public Sub TruncateMiliseconds(row As DataRow, column As DataColumn)
        ' DBNull cells are left as they are, because converting DBNull to Date on the next line
        ' would throw.
        If row.IsNull(column) Then
            Exit Sub
        End If
        Dim dateValue As Date = row(column)
        ' The cell is written only when there are milliseconds to drop, so values already on whole
        ' seconds are never assigned.
        If dateValue.Millisecond > 0 Then
            row(column) = dateValue.TruncateMiliseconds
        End If
    End Sub

    ''' <summary>
    ''' The SQL type of the column: the one its schema row gives (varchar(50), decimal(10,2)), else the SQL Server type
    ''' of its .NET type.
    ''' </summary>
    <Extension()>
    Public Function SqlType(column As DataColumn) As String
        ' Falls back to the SQL Server name of the .NET type when there is no schema row or the
        ' schema row yields no type name.
        Dim schema As DataRow = column.GetSchemaRow
        Return If(schema?.DataTypeTypeFromSchemaRow?.FullName, column.DataType.SqlServerType)
    End Function

    ''' <summary>
    ''' The step that a column's "Transformation" extended property holds: it runs on each row's values before the row
    ''' is loaded (Conexion.ExecuteQuery); Nothing when the column has none.
    ''' </summary>
    <Extension()>
    Public Function Transformation(column As DataColumn) As Action(Of Object())
        ' Nothing both when the property is missing and when it holds anything other than an
        ' Action(Of Object()).
        Return TryCast(column.ExtendedProperties("Transformation"), Action(Of Object()))
    End Function

    <Extension()>
    Public Function GetSchemaRow(column As DataColumn) As DataRow

        Dim schema As DataTable = column.Table.GetSchemaDataTable
        If schema IsNot Nothing Then
            ' The column name goes through SydadexSerialize before it is put into the Select
            ' filter; the first matching schema row wins, and Nothing is returned when none names
            ' this column.
            Return schema.Select($"ColumnName={column.ColumnName.SydadexSerialize}").FirstOrDefault
        Else
            Return Nothing
        End If

    End Function

    <Extension()>
    Public Function GetSchemaDataTable(table As DataTable) As DataTable

        ' A schema stored in the "TableSchema" extended property takes precedence; otherwise a
        ' fresh schema table is built from a DataTableReader each call and is not stored back.
        Dim schema As DataTable = If(table Is Nothing, Nothing, table.GetExtendedProperty(Of DataTable)("TableSchema", Nothing))
        If table Is Nothing Then
            Return Nothing
        ElseIf schema IsNot Nothing Then
            Return schema
        End If

        Using rader As DataTableReader = New DataTableReader(table)
            Return rader.GetSchemaTable
        End Using

    End Function

    <Extension()>
    Public Function LocalString(dr As DataRow, column As DataColumn) As String

        Dim myValue As Object = dr.GetItem(Of Object)(column)

        Return column.StringFormat.ApplyFormatTo(myValue)

    End Function

    <Extension()>
    Public Function DataRowView(dr As DataRow) As DataRowView
        ' Linear scan of the default view; gives Nothing for rows the view hides, such as deleted
        ' rows under the default row state filter.
        Return dr.Table.DefaultView.Cast(Of DataRowView).FirstOrDefault(Function(drv) drv.Row Is dr)
    End Function

    <Extension()>
    Public Function DataRowViews(rows As IEnumerable(Of DataRow)) As IEnumerable(Of DataRowView)

        ' Rows with no view are dropped, so the result can be shorter than the input; each row
        ' costs a full scan of its table's view.
        Return rows.Select(Function(row) row.DataRowView).SkipNulls

    End Function

    <Extension()>
    Public Function MatchColumn(row As DataRow, columnName As String, value As Object) As Boolean
        ' Uses Object.Equals on the boxed cell, so types must match: an Integer 5 cell does not
        ' match a Long 5, and a DBNull cell matches only DBNull.Value.
        Return row.ContainsColumn(columnName) AndAlso row(columnName).Equals(value)
    End Function

    <Extension()>
    Public Function MatchColumns(row1 As DataRow, columnNames As IEnumerable(Of String), values As IEnumerable(Of Object)) As Boolean
        ' Null sequences count as empty, and differing counts give False at once.
        Dim ncl As Integer = columnNames.EmptyIfNull.Count
        If ncl <> values.EmptyIfNull.Count Then
            Return False
        End If
        ' Names and values are paired by position: names {"Id","Code"} with values {7,"A"} match
        ' only if row("Id") equals 7 and row("Code") equals "A".
        Return ncl.Range(0).ToList.TrueForAll(Function(index) row1.MatchColumn(columnNames.ElementAt(index), values.ElementAt(index)))
    End Function

    <Extension()>
    Public Function ItemOrNothing(row As DataRow, dc As DataColumn) As Object
        ' DBNull and a missing row both become Nothing.
        Return If(row Is Nothing OrElse row.IsNull(dc), Nothing, row(dc))
    End Function

    <Extension()>
    Public Function ItemOrNothing(row As DataRow, columnIndex As Integer) As Object
        ' ItemArray builds a new array of the whole row on each call.
        Return If(row Is Nothing OrElse row.IsNull(columnIndex), Nothing, row.ItemArray(columnIndex))
    End Function

    <Extension()>
    Public Function ToSqlFormat(row As DataRow, columnName As String) As String
        ' A missing column or a DBNull cell gives the literal text NULL.
        Return If(row.Table.Columns.Contains(columnName) AndAlso Not row.IsNull(columnName), ObjectToSqlFormat(row(columnName)), "NULL")
    End Function

    <Extension()>
    Public Function NameAndSqlType(column As DataColumn) As String

        Dim schema As DataRow = column.GetSchemaRow

        ' Empty string when the column has no schema row; the dialect comes from the schema row
        ' itself.
        Return If(schema Is Nothing, String.Empty, CreateTableBuilder.NameAndSqlType(schema, Nothing, schema.GetSqlDialect))

    End Function

    <Extension()>
    Public Function GetColumn(row As DataRow, columnName As String) As DataColumn
        Return row.Table.GetColumn(columnName)
    End Function

    <Extension()>
    Public Function ToReplacements(dr As DataRow) As List(Of Replacement)
        ' One Replacement per column, pairing the column name with the cell read as a string.
        Return dr.Table.DataColumns.Select(Function(dc) New Replacement(dc.ColumnName, dr.GetItem(Of String)(dc))).ToList
    End Function

    <Extension()>
    Public Function GetColumnNameFromSchemaRow(schemaRow As DataRow) As String
        Return schemaRow.GetItem(Of String)(SchemaColumnName)
    End Function

    <Extension()>
    Public Function SchemaAllowDBNull(schemaRow As DataRow) As Boolean

        Dim columnName As String = "AllowDBNull"

        ' AllowDBNull is taken as True when the schema table lacks that column or holds DBNull in
        ' it.
        Return If(schemaRow.Table.ContainsColumn(columnName) AndAlso Not schemaRow.IsNull(columnName), schemaRow.GetItem(Of Boolean)(columnName), True)

    End Function

    <Extension()>
    Public Function DataTypeTypeFromSchemaRow(schemaRow As DataRow) As DataType
        ' Dialects outside the supported set are treated as SQL Server.
        Dim currentDialect As SqlDialect = schemaRow.GetSqlDialect
        If Not Dialect.SupportedDialects.Contains(currentDialect) Then
            currentDialect = SqlDialect.SqlServer
        End If

        ' Turns DBNull into 0, so a missing size, precision or scale is passed on as 0.
        Dim orZero As Func(Of Object, Object) = Function(obj) If(obj Is DBNull.Value, 0, obj)
        Dim allowDBNull As Boolean = schemaRow.SchemaAllowDBNull
        Dim dataTypeName As String
        ' A provider type name is preferred; otherwise the name is derived from the .NET type in
        ' the DataType column.
        If schemaRow.Table.ColumnNames.Contains(SchemaDataTypeName) Then
            dataTypeName = schemaRow(SchemaDataTypeName)
        Else
            Dim hasDataType As Boolean = schemaRow.Table.ColumnNames.Contains("DataType")
            Dim valueType As Type = TryCast(schemaRow("DataType"), Type)
            ' UShort and UInteger are both mapped to Int32 before the dialect name is looked up.
            If valueType Is GetType(UShort) Then
                valueType = GetType(Int32)
            End If
            If valueType Is GetType(UInteger) Then
                valueType = GetType(Int32)
            End If
            dataTypeName = valueType.DialectTypeName(currentDialect)
            ' A Decimal with no precision returns -1 for size, precision and scale instead of the
            ' 0 that orZero would give.
            If valueType Is GetType(Decimal) AndAlso schemaRow.IsNull(SchemaNumericPrecision) Then
                Return dataTypeName.ToDataType(currentDialect, -1, -1, -1)
            End If
            ' With no dialect name, the short .NET name is used: System.Guid becomes Guid.
            If dataTypeName Is Nothing Then
                dataTypeName = valueType.ToString.Split(".").Last
            End If
        End If
        ' Keeps only the text after the last dot, lowercased: System.String becomes string.
        dataTypeName = dataTypeName.Split(".").Last.ToLowerInvariant
        If dataTypeName Is Nothing Then
            dataTypeName = "unkonwnType"
        End If
        Dim columnSize As Integer = orZero(schemaRow(SchemaColumnSize))
        Dim numericPrecission As Integer = orZero(schemaRow(SchemaNumericPrecision))
        Dim numericScale As Integer = orZero(schemaRow(SchemaNumericScale))
        Return dataTypeName.ToDataType(currentDialect, columnSize, numericPrecission, numericScale)
    End Function


    <Extension()>
    Public Function GetColumnNameFromStatisticsRow(statisticsRow As DataRow) As String
        ' The statistics column is named by the ColumnName member of StatisticsColumns.
        Return statisticsRow.GetItem(Of String)(StatisticsColumns.ColumnName.ToString)
    End Function


    <Extension()>
    Public Function AddCell(Of T)(row As DataRow, columnName As String, value As T) As DataColumn

        Dim newColumn As DataColumn
        ' DataColumn cannot hold a Nullable type, so an Integer? cell gets a column of the type
        ' NotNullableDataColumnType returns, made to allow DBNull.
        If GetType(T).IsNullableType Then
            newColumn = row.Table.Columns.Add(columnName, GetType(T).NotNullableDataColumnType)
            newColumn.AllowDBNull = True
        Else
            newColumn = row.Table.AddColumn(Of T)(columnName)
        End If

        ' A Nothing value leaves the new cell at the column's default.
        If value IsNot Nothing Then
            row(newColumn) = value
        End If

        Return newColumn

    End Function

    <Extension()>
    Public Function ToEntity(Of T)(row As DataRow) As T
        ' A null row gives the default of T.
        If row Is Nothing Then
            Return Nothing
        End If
        Dim entity As Object = GetType(T).InvokeConstructor
        row.SetPropertiesInto(entity)
        Return entity
    End Function

    <Extension()>
    Public Sub SetPropertiesInto(row As DataRow, obj As Object)
        If row Is Nothing Then
            Exit Sub
        End If

        Dim objType As Type = obj.GetType
        Dim columnName As String

        ' A column is copied only when its cell is not DBNull and the object has a settable
        ' property found by that name; CreateFrom converts the cell to the property's type.
        For Each name As String In row.ColumnNames
            columnName = name.ToString
            If row.ContainsColumn(columnName) Then
                Dim property_info As Reflection.PropertyInfo = objType.GetPropertyByName(columnName)
                If Not row.IsNull(columnName) AndAlso property_info IsNot Nothing AndAlso property_info.SetMethod IsNot Nothing Then
                    Dim obj_value As Object = property_info.PropertyType.CreateFrom(row(columnName), Nothing)
                    property_info.SetValue(obj, obj_value)
                End If
            End If
        Next

    End Sub

End Module
