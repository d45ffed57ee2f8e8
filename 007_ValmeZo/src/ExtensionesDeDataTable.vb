' Extension methods over DataTable, DataColumn, DataRow and DataSet that summarise, aggregate,
' pivot and unpivot tables, read and write cells with type conversion, and turn tables into XML,
' JSON, CSV and RenreVo query text. XML output always passes through ToStream, which first changes
' the input table by setting its date columns to Unspecified mode and attaching it to a DataSet.
' JSON output recurses: ToJsonObject expands a column whose extended properties hold a
' DataRelation into child rows through ToJsonNode. Per-column settings are stored as extended
' properties keyed by TableExtendeProperties names; the UpdateExtendedPropertiesFrom methods write
' them and StringFormat, IsMeasure, HasPartialResults, RenreVo and ToJsonObject read them back.
' The INSERT and MERGE builders all share SelectRenreVo and TableToRenreVo.
Imports Npgsql.Internal
Imports System.IO
Imports System.Linq.Expressions
Imports System.Net.Http
Imports System.Text.Json.Nodes
Imports System.Xml
Imports System.Xml.Schema
Imports Sydadex.Sql


<Runtime.CompilerServices.Extension()>
Public Module ExtensionesDeDataTable

    ''' <summary>
    ''' When the table is flagged as holding only partial results, statistics are computed by
    ''' running its stored RenreVo query through the engine instead of from the rows held in memory.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Statistics(dt As DataTable, engine As EngineContext) As DataTable
        If HasPartialResults(dt) Then
            Dim sql = RenreVo(dt)
            ' If no RenreVo text is stored, sql is Nothing and the null-conditional chain makes
            ' the method return Nothing.
            Return sql?.ToQueryStatement.Statistics(engine)
        Else
            Return Statistics(dt)
        End If
    End Function

    ''' <summary>
    ''' Builds one summary row per source column, in column order, from every cell value collected
    ''' in memory.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Statistics(dt As DataTable) As DataTable
        ' Crear la tabla de resultados
        Dim summaryTable As New DataTable("Statistics")
        ' Result column names are the StatisticsColumns member names, so renaming an enum member
        ' renames the output column.
        summaryTable.Columns.Add(StatisticsColumns.Position.ToString(), GetType(Integer))
        summaryTable.Columns.Add(StatisticsColumns.ColumnName.ToString(), GetType(String))
        summaryTable.Columns.Add(StatisticsColumns.DataType.ToString(), GetType(String))
        summaryTable.Columns.Add(StatisticsColumns.RowsCount.ToString(), GetType(Integer))
        summaryTable.Columns.Add(StatisticsColumns.IsUnique.ToString(), GetType(String)) ' Almacena "UNIQUE" si es único o NULL en otro caso
        summaryTable.Columns.Add(StatisticsColumns.Nullable.ToString(), GetType(String))
        summaryTable.Columns.Add(StatisticsColumns.NullValues.ToString(), GetType(Integer))
        summaryTable.Columns.Add(StatisticsColumns.NotNullValues.ToString(), GetType(Integer))
        summaryTable.Columns.Add(StatisticsColumns.PctNotNullValues.ToString(), GetType(Double))
        summaryTable.Columns.Add(StatisticsColumns.DistinctValues.ToString(), GetType(Integer))

        ' Diccionario para almacenar los valores de cada columna
        Dim columnData As New Dictionary(Of DataColumn, List(Of Object))()
        ' One list per column, keyed by the DataColumn object itself. The second pass then fills
        ' all lists in a single sweep over the rows.
        For Each col As DataColumn In dt.Columns
            columnData(col) = New List(Of Object)()
        Next

        ' Recopilar valores de cada columna
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                ' Null cells are stored as DBNull.Value. They are kept in the list, so they count
                ' as one distinct value and as part of the total.
                columnData(col).Add(row(col))
            Next
        Next

        ' Llenar la tabla de resumen con los datos de cada columna
        Dim position As Integer = 1
        For Each col As DataColumn In dt.Columns
            Dim summaryRow As DataRow = summaryTable.NewRow()
            Dim values As List(Of Object) = columnData(col)

            ' Contar valores distintos, nulos y no nulos
            Dim distinctValuesCount As Integer = values.Distinct().Count()
            Dim nullCount As Integer = If(values.Contains(DBNull.Value), values.Where(Function(v) v Is DBNull.Value).Count(), 0)
            Dim notNullCount As Integer = values.Count() - nullCount
            ' An empty column reports 1 (100%) instead of dividing by zero. Otherwise the result
            ' is the not-null share; for 3 of 4 cells it is 0.75.
            Dim pctNotNull As Double = If(values.Count() = 0, 1, If(notNullCount = 0, 0, notNullCount / values.Count()))

            ' Tipo de dato
            Dim colSchema = col.GetSchemaRow
            ' The reported type comes from the column's schema row, not from DataColumn.DataType.
            ' The null-conditional leaves it Nothing when there is no schema row.
            Dim columnType = colSchema?.DataTypeTypeFromSchemaRow

            ' Llenar los valores en la nueva tabla
            summaryRow(StatisticsColumns.Position.ToString()) = position
            summaryRow(StatisticsColumns.ColumnName.ToString()) = col.ColumnName
            summaryRow(StatisticsColumns.DataType.ToString()) = columnType?.FullName
            summaryRow(StatisticsColumns.RowsCount.ToString()) = dt.Rows.Count
            ' UNIQUE needs no nulls and every value distinct. A column in an empty table has 0
            ' values and 0 distinct values, so it is reported as UNIQUE.
            summaryRow(StatisticsColumns.IsUnique.ToString()) = If(nullCount = 0 AndAlso values.Count() = distinctValuesCount, "UNIQUE", DBNull.Value)
            ' Reflects whether a null was actually seen in the data, not the column's AllowDBNull
            ' setting.
            summaryRow(StatisticsColumns.Nullable.ToString()) = If(values.Contains(DBNull.Value), "NULL", "NOT NULL") ' Nueva columna
            summaryRow(StatisticsColumns.NullValues.ToString()) = nullCount
            summaryRow(StatisticsColumns.NotNullValues.ToString()) = notNullCount
            summaryRow(StatisticsColumns.PctNotNullValues.ToString()) = pctNotNull ' Nueva columna
            summaryRow(StatisticsColumns.DistinctValues.ToString()) = distinctValuesCount

            ' Agregar la fila a la tabla de resultados
            summaryTable.Rows.Add(summaryRow)
            position += 1
        Next

        ' Marks the summary rows Unchanged so callers do not see them as pending additions.
        summaryTable.AcceptChanges()
        ' Retornar la tabla de resultados
        Return summaryTable
    End Function

    ''' <summary>
    ''' Obtiene el valor máximo en la columna especificada de un DataTable.
    ''' </summary>
    ''' <param name="dt">El DataTable del cual se desea obtener el valor máximo.</param>
    ''' <param name="colName">El nombre de la columna de la cual se desea obtener el valor máximo.</param>
    ''' <returns>El valor máximo en la columna especificada, o un valor predeterminado si no se encuentra.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function MaxValue(ByVal dt As DataTable, ByVal colName As String) As Double
        ' Finds the column by name through GetColumnByName. An unknown or Nothing name leaves dc
        ' as Nothing, and the null-conditional call then skips the aggregate.
        Dim dc = GetColumnByName(dt, colName)
        Return dc?.Max()
    End Function


    ''' <summary>
    ''' Obtiene el valor mínimo en la columna especificada de un DataTable.
    ''' </summary>
    ''' <param name="dt">El DataTable del cual se desea obtener el valor mínimo.</param>
    ''' <param name="colName">El nombre de la columna de la cual se desea obtener el valor mínimo.</param>
    ''' <returns>El valor mínimo en la columna especificada, o un valor predeterminado si no se encuentra.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function MinValue(ByVal dt As DataTable, ByVal colName As String) As Double
        Dim dc = GetColumnByName(dt, colName)
        Return dc?.Min()
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Avg(ByVal dt As DataTable, ByVal colName As String) As Double
        Dim dc = GetColumnByName(dt, colName)
        Return dc?.Avg()
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Sum(ByVal dt As DataTable, ByVal colName As String) As Double
        Dim dc = GetColumnByName(dt, colName)
        Return dc?.Sum()
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetColumnByName(ByVal dt As DataTable, ByVal colName As String) As DataColumn

        ' A Nothing name is caught here because the collection lookup below would not accept it.
        If colName Is Nothing Then Return Nothing

        ' Lookup follows DataColumnCollection name matching. A missing column returns Nothing
        ' rather than throwing.
        If dt.Columns.Contains(colName) Then Return dt.Columns(colName)
        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps DataTable.Compute. DataTable.Compute returns DBNull when the expression has no value,
    ''' for example an aggregate over no matching rows.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Private Function Compute(Of T)(dt As DataTable, expression As String, filter As String) As T
        Dim value = dt.Compute(expression, filter)
        ' Maps that DBNull to the default value of T, so callers never receive DBNull.
        If value Is DBNull.Value Then Return GetType(T).DefaultValue
        Return value
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Compute(Of T)(dt As DataTable, expression As String) As T
        ' An empty filter string makes DataTable.Compute evaluate the expression over all rows.
        Return dt.Compute(Of T)(expression, String.Empty)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub MakeSerializable(dt As DataTable)
        ' DataTable.WriteXml refuses a table without a name, so an unnamed table is named "result"
        ' before serialisation.
        If String.IsNullOrEmpty(dt.TableName) Then
            dt.TableName = "result"
        End If
        AssignDataSet(dt)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub AssignDataSet(dt As DataTable)
        ' Only a table that has no DataSet yet is wrapped. A table already in a DataSet keeps it,
        ' whatever its name.
        If dt.DataSet Is Nothing Then
            Dim ds As New DataSet("Root")
            ' Constraints are not enforced, so adding the table does not validate its existing
            ' rows against its constraints.
            ds.EnforceConstraints = False
            ds.Tables.Add(dt)
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub RemoveDataSet(dt As DataTable)
        If dt.DataSet IsNot Nothing Then
            dt.DataSet.Tables.Remove(dt)
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub ChangeDataSet(dt As DataTable, ds As DataSet)
        ' A DataTable can belong to only one DataSet. The table must leave its current one before
        ' ds.Tables.Add accepts it.
        dt.RemoveDataSet
        ds.Tables.Add(dt)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub MakeExcelSerializable(dt As DataTable)
        TruncateMilisecondsOnDateTimeColumns(dt)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub TruncateMilisecondsOnDateTimeColumns(dt As DataTable)
        Dim dcs As DataColumnCollection = dt.Columns
        For Each dc As DataColumn In dcs
            ' Only columns typed exactly as Date are touched. Each of their cells is handed to
            ' TruncateMiliseconds row by row.
            If dc.DataType Is GetType(Date) Then
                For Each dr As DataRow In dt.Rows
                    dr.TruncateMiliseconds(dc)
                Next
            End If
        Next
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function ToHttpResponseMessage(dt As DataTable, schemaMode As SchemaMode, Optional schemaUrl As Uri = Nothing) As HttpResponseMessage
        ' Data-only output goes through an XDocument so a schema location can be set on it. The
        ' other modes send the raw XML text encoded as UTF-8.
        If schemaMode = SchemaMode.OnlyData Then
            Dim xDoc = dt.ToXDocument(schemaUrl)
            Return xDoc.ToXmlResponseMessage()
        Else
            Dim xml = dt.ToXmlString(schemaMode)
            Return xml.ToXmlResponseMessage(System.Text.Encoding.UTF8)
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToXDocument(dt As DataTable, schemaLocation As Uri) As XDocument
        Dim xdoc = dt.ToXDocument()
        xdoc.SetSchemaLocation(schemaLocation)
        Return xdoc
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToXmlString(dt As DataTable, schemaMode As SchemaMode) As String
        Dim msm = dt.ToStream(schemaMode)
        ' MemoryStream.ToArray copies the whole buffer whatever the stream position is, so the
        ' stream returned by ToStream needs no rewind here.
        Return System.Text.Encoding.UTF8.GetString(msm.ToArray)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToJsonString(dt As DataTable) As String
        Return dt.ToDictionaryList.JsonSerialize()
    End Function

    <Runtime.CompilerServices.Extension()>
    Private Function ToStream(dt As DataTable, schemaMode As SchemaMode) As MemoryStream
        ' ToStream changes the caller's table: it sets date columns to Unspecified mode and may
        ' rename the table and attach it to a new DataSet. These changes stay after the call.
        dt.RemoveDateTimeOffset()
        dt.MakeSerializable()

        Dim ms As New MemoryStream
        ' A schemaMode value other than the three cases below leaves the stream empty.
        Select Case schemaMode
            Case SchemaMode.OnlySchema
                dt.WriteXmlSchema(ms)
            Case SchemaMode.OnlyData
                dt.WriteXml(ms, System.Data.XmlWriteMode.IgnoreSchema)
            Case SchemaMode.Both
                dt.WriteXml(ms, System.Data.XmlWriteMode.WriteSchema)
        End Select
        ' The stream is returned positioned at its end. Readers must either rewind it, as
        ' ToXDocument does, or use ToArray.
        Return ms
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ToXDocument(dt As DataTable) As XDocument
        Dim ms = ToStream(dt, SchemaMode.OnlyData)
        ' Rewinds the stream so the reader starts at the first byte the XML write produced.
        ms.Position = 0

        Dim settings As New XmlReaderSettings
        ' Fragment conformance lets the reader accept the written output even without an XML
        ' declaration.
        settings.ConformanceLevel = Xml.ConformanceLevel.Fragment
        Dim xReader = XmlReader.Create(ms, settings)
        ' Skips any declaration or whitespace and stops on the root element, so the empty-element
        ' test below looks at the root.
        xReader.MoveToContent()
        ' A table with no rows serialises as an empty root element. In that case the reader is
        ' advanced and a fresh document with an empty "Root" element in no namespace is returned
        ' instead.
        If xReader.IsEmptyElement Then
            xReader.Read
            Return New xDocument(New xElement(xName.Get("Root", "")))
        Else
            Return xDocument.Load(xReader)
        End If
    End Function


    ''' <summary>
    ''' Values are written with plain ToString and joined with the separator, without quoting;
    ''' DBNull becomes an empty string. ToCSV further down is the variant that quotes and formats by
    ''' type.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> ' es para pasar el data table a un csv
    Public Function ToString(dt As DataTable, separator As String)

        ' Crear un StringBuilder para construir el texto final
        Dim sb As New System.Text.StringBuilder()

        ' Obtener los nombres de las columnas
        Dim columnNames As List(Of DataColumn) = (From c As DataColumn In dt.Columns).ToList

        ' Añadir los nombres de las columnas al texto
        sb.AppendLine(String.Join(separator, columnNames.Select(Function(c) c.ColumnName)))

        ' Recorrer cada fila del DataTable
        For Each row As DataRow In dt.Rows
            ' Recorrer cada columna y unir los valores de la fila con el separador
            sb.AppendLine(String.Join(separator, columnNames.Select(Function(c) row(c).ToString())))
        Next

        ' Devolver el texto como una cadena
        Return sb.ToString()

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub RemoveDateTimeOffset(dt As DataTable)
        For Each col As DataColumn In dt.Columns
            If col.DataType Is GetType(Date) Then
                ' Unspecified mode makes XML serialisation write dates without a time-zone offset.
                ' ToStream relies on this before writing.
                col.DateTimeMode = DataSetDateTime.Unspecified
            End If
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function PivotTable(table As DataTable, ByVal columnX As String) As DataTable

        Return PivotTable(table, columnX, Nothing, True)

    End Function

    ''' <summary>
    ''' Transposes the table. Each non-X column becomes a row, and each row's X value becomes a
    ''' column. For columns Name, A, B with rows (x1,1,2) and (x2,3,4) and columnX = Name, the
    ''' result has columns Name, x1, x2 and rows A:1,3 and B:2,4, with cells stored as text.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function PivotTable(table As DataTable, ByVal columnX As String, customSort As System.Collections.IList, ASC As Boolean) As DataTable

        Dim newTable As New DataTable()
        newTable.BeginInit()
        Dim column As String = columnX

        ' The per-row filler is chosen first but only runs in the last loop. It reads
        ' newTable.Rows(j), so all target rows and columns must exist before it is called.
        Dim del As Action(Of DataRow)
        If String.IsNullOrEmpty(column) Then
            column = Common.Language.Literals.Columns
            ' With no X column, every source column becomes a row. Each non-null cell is written
            ' as text into the second column, and the row index j advances only after a write.
            del = Sub(originRow As DataRow)
                      Dim j As Integer = 0
                      For Each dc As DataColumn In table.Columns


                          If Not originRow.IsNull(dc) Then
                              newTable.Rows(j).Item(1) = originRow(dc).ToString

                              j = j + 1
                          End If

                      Next

                  End Sub
        Else
            del = Sub(originRow As DataRow)
                      ' The target column is found by the text of the row's X value. This matches
                      ' the names the helper added with value.ToString.
                      Dim targetColumn As DataColumn = newTable.Columns(originRow(columnX).ToString)

                      Dim j As Integer = 0
                      For Each dc As DataColumn In table.Columns
                          If Not dc.ColumnName.Equals(columnX) Then
                              If Not originRow.IsNull(dc) Then
                                  newTable.Rows(j).Item(targetColumn) = originRow(dc).ToString
                              End If
                              j = j + 1
                          End If
                      Next
                  End Sub
        End If

        ' The first column of the new table holds the original column names. It is named after
        ' columnX, or after the localized Columns literal when there is no X column.
        newTable.Columns.Add(column)

        ' Adds one column per X value, or a single Values column, and returns the names it added.
        ' Duplicate X values throw inside this call.
        Dim setOfcolumnsNames As HashSet(Of String) = EstablecerColumnasPivotadasYObtenerNombres(table, newTable, columnX, customSort, ASC)

        newTable.BeginLoadData()

        ' Creates one output row per source column, skipping the X column itself and any column
        ' whose name equals one of the added column names.
        For Each dc As DataColumn In table.Columns
            If Not setOfcolumnsNames.Contains(dc.ColumnName) Then
                If Not dc.ColumnName.Equals(columnX) Then
                    Dim newRow As DataRow = newTable.NewRow()
                    newRow(0) = dc.ColumnName
                    newTable.Rows.Add(newRow)
                End If
            End If
        Next

        ' Fills the cells only after the row skeleton exists. Each source row writes into the
        ' column named by its X value.
        For Each row As DataRow In table.Rows
            del(row)
        Next
        'AddRows is not possible if you're using like that in dataLoaders
        newTable.EndLoadData()
        newTable.EndInit()

        ' Leaves every row Unchanged, so the pivoted table carries no pending changes.
        newTable.AcceptChanges()
        Return newTable
    End Function



    ''' <summary>
    ''' Classic pivot: distinct columnY values become rows and distinct columnToFilterOnX values
    ''' become columns named "valueColumn x", with the valueColumn cell as the content. Rows
    ''' (2023,Q1,10), (2023,Q2,12) and (2024,Q1,8) with valueColumn V give columns Y, "V Q1", "V Q2"
    ''' and rows 2023:10,12 and 2024:8,null.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function PivotTableFiltrando(table As DataTable, columnY As String, columnToFilterOnX As String, valueColumn As String, customSortX As System.Collections.IList, ASC As Boolean) As DataTable

        ' Crear una nueva tabla para almacenar los resultados pivotados
        Dim pivotTable As New DataTable()
        pivotTable.BeginInit()

        ' Agregar la columna Y como la primera columna
        pivotTable.Columns.Add(columnY)

        ' Obtener los valores únicos de X para crear las columnas necesarias
        Dim uniqueValuesX As New List(Of Object)()
        ' Collects the X values in order of first appearance. List.Contains compares the boxed
        ' values with Equals.
        For Each row As DataRow In table.Rows
            Dim value = row(columnToFilterOnX)
            If Not uniqueValuesX.Contains(value) Then
                uniqueValuesX.Add(value)
            End If
        Next

        ' Configurar si se usa una lista personalizada de ordenación o el orden natural
        If customSortX IsNot Nothing Then
            ' Values are ordered by their position in customSortX. A value not in that list gets
            ' IndexOf -1 and sorts first when ascending; ASC = False reverses the whole order.
            ' Without a custom list, first-appearance order is kept.
            uniqueValuesX.Sort(Function(v1, v2) customSortX.IndexOf(v1).CompareTo(customSortX.IndexOf(v2)) * If(ASC, 1, -1))
        End If

        ' Agregar una columna por cada valor único de X
        For Each valueX In uniqueValuesX
            ' Columns are added in the same order as uniqueValuesX. That is why the cell for an X
            ' value can later be addressed by its list index plus one, the one skipping the Y
            ' column. Each new column takes the data type of valueColumn.
            pivotTable.Columns.Add($"{valueColumn} {valueX}", table.Columns(valueColumn).DataType)
        Next

        ' Comenzar la carga de datos en la tabla pivotada
        pivotTable.BeginLoadData()

        ' Diccionario para agrupar filas por los valores de Y
        Dim groupedRows As New Dictionary(Of String, DataRow)

        ' Rellenar la tabla pivotada
        For Each row As DataRow In table.Rows
            ' Rows are grouped through a dictionary keyed by String, so the Y value is converted
            ' to text for the lookup. Y values with the same text share one output row.
            Dim valueY = row(columnY)
            Dim pivotRow As DataRow

            ' Verificar si ya existe una fila para el valor actual de Y
            If Not groupedRows.ContainsKey(valueY) Then
                ' Crear una nueva fila y agregarla al diccionario
                pivotRow = pivotTable.NewRow()
                pivotRow(0) = valueY
                ' The row is registered in the dictionary and the table together. A later (Y, X)
                ' pair that repeats overwrites the earlier cell.
                groupedRows.Add(valueY, pivotRow)
                pivotTable.Rows.Add(pivotRow)
            Else
                ' Si ya existe, usar la fila correspondiente
                pivotRow = groupedRows(valueY)
            End If

            ' Asignar el valor de la columna V a la columna Vi correspondiente
            pivotRow(uniqueValuesX.IndexOf(row(columnToFilterOnX)) + 1) = row(valueColumn)
        Next

        ' Finalizar la carga de datos
        pivotTable.EndLoadData()
        pivotTable.EndInit()
        pivotTable.AcceptChanges()

        ' Retornar la tabla pivotada
        Return pivotTable
    End Function

    ''' <summary>
    ''' Adds the X-value columns for PivotTable, all typed Object, and returns their names so the
    ''' caller can tell which source columns must not become rows.
    ''' </summary>
    Private Function EstablecerColumnasPivotadasYObtenerNombres(oldTable As DataTable, newTable As DataTable, columnX As String, customSort As System.Collections.IList, ASC As Boolean) As HashSet(Of String)
        Dim columnNames As New HashSet(Of String)

        ' Without an X column there is one Object column named by the localized Values literal,
        ' and no uniqueness check.
        If String.IsNullOrEmpty(columnX) Then

            columnNames.Add(Common.Language.Literals.Values)
            newTable.Columns.Add(Common.Language.Literals.Values, GetType(Object))

        Else

            ' With a custom order, values are gathered first and sorted before any column is
            ' added, because column order is fixed at the moment of adding.
            If customSort IsNot Nothing Then

                Dim r As New List(Of Object)

                For Each row As DataRow In oldTable.Rows
                    Dim value As Object = row(columnX)

                    ' Each X value may appear only once; a repeat throws. The check uses the text
                    ' form stored in columnNames.
                    If Not columnNames.Contains(value) Then

                        r.Add(value)

                        columnNames.Add(value.ToString)

                    Else

                        Throw New Exception(String.Format(Common.Language.Literals.InvertTableColumnXNotUniqueValues, columnX))

                    End If

                Next

                ' Same ordering rule as in PivotTableFiltrando. For customSort {"b","a"} and
                ' values a, b, c, the indices are 1, 0, -1, so ascending order gives c, b, a.
                r.Sort(Function(v1 As Object, v2 As Object) customSort.IndexOf(v1).CompareTo(customSort.IndexOf(v2)) * If(ASC, 1, -1))

                For Each o As Object In r

                    newTable.Columns.Add(o.ToString, GetType(Object))

                Next

            Else

                ' Without a custom order, columns follow the first appearance of each value's
                ' text, and a repeated text throws.
                For Each row As DataRow In oldTable.Rows

                    Dim value As String = row(columnX).ToString

                    If Not columnNames.Contains(value) Then

                        columnNames.Add(value)

                        newTable.Columns.Add(value, GetType(Object))

                    Else

                        Throw New Exception("The inversion used must have unique values for column " & columnX)

                    End If
                Next

            End If

        End If

        Return columnNames
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Format(dr As DataRow, dc As DataColumn, tags As StringDictionary(Of Object)) As String
        ' The "format" tag wins. With no tags, or an empty tag value, the default format for the
        ' column's data type is used.
        Dim strFormat As String = tags?.Eval(Of String)("format")
        If strFormat.IsNullOrEmpty Then strFormat = dc.DataType.DefaultStringFormat

        Return strFormat.ApplyFormatTo(dr(dc))

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function FormatNeutral(dr As DataRow, dc As DataColumn) As String
        Return NeutralForm.FormatNeutral(dr(dc), Nothing)
    End Function

    '==========================================================
    ' ITEM & Column
    '==========================================================


    ''' <summary>
    ''' If exist Column return a value, if not returns defaultValue
    ''' column names allways trated as SnakeCase 
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="row"></param>
    ''' <param name="columnName"></param>
    ''' <param name="defalutValue"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function GetValueIfExistsColumn(Of T)(row As DataRow, columnName As String, defalutValue As T) As T

        ' Columns are scanned in order and the first one whose name matches columnName, either as
        ' given or in snake case, wins. The comparison is done with EsEquivalente.
        For Each dc As DataColumn In row.Table.DataColumns
            Dim colName As String = dc.ColumnName
            If columnName.EsEquivalente(colName) OrElse
               columnName.ToSnakeCase.EsEquivalente(colName) Then
                ' A matched column is converted through CreateFrom even when its cell is null.
                ' defalutValue is returned only when no column matches.
                Return CType(GetType(T).CreateFrom(row(dc)), T)
            End If
        Next

        Return defalutValue

    End Function


    <Runtime.CompilerServices.Extension>
    Public Function GetColumnValue(Of T)(row As DataRow, columnName As String) As T

        ' Unlike GetValueIfExistsColumn, a missing column is an error here rather than a default.
        If Not row.ContainsColumn(columnName) Then Throw New CronoException(String.Format(Language.Literals.TableDoesNotHaveColumnParameterBetweenQuotes, columnName))
        Return GetValueIfExistsColumn(Of T)(row, columnName)

    End Function

    ''' <summary>
    ''' column names allways trated as SnakeCase 
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="row"></param>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function GetValueIfExistsColumn(Of T)(row As DataRow, columnName As String) As T
        ' GetValue returns Nothing for a missing column and DBNull for a null cell. Both are
        ' passed to CreateFrom for T.
        Dim dotNetValue As Object = row.GetValue(columnName)

        Return CType(GetType(T).CreateFrom(dotNetValue), T)
    End Function

    ''' <summary>
    ''' column names allways trated as SnakeCase 
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function GetValue(row As DataRow, columnName As String) As Object
        Dim dc As DataColumn = row.GetColumn(columnName)
        ' A missing column and a null cell are kept apart: the first gives Nothing, the second
        ' gives DBNull.Value.
        If dc Is Nothing Then Return Nothing
        If row.IsNull(dc) Then Return DBNull.Value

        Return row(dc)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub SetValue(row As DataRow, columnName As String, value As Object)
        ' The column is looked up by name in the DataColumnCollection, not through GetColumn as in
        ' GetValue. An unknown column makes the call a silent no-op.
        Dim dc As DataColumn = row.Table.GetColumnByName(columnName)
        If dc Is Nothing Then Exit Sub

        ' DataRow stores null as DBNull, so Nothing is translated. Any other value is converted to
        ' the column's data type before it is assigned.
        If value Is Nothing Then
            value = DBNull.Value
        Else
            value = dc.DataType.CreateFrom(value)
        End If

        row(dc) = value
        Exit Sub

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function GetValues(row As DataRow, columnNames As IEnumerable(Of String)) As IEnumerable(Of Object)

        ' The result is materialised, one entry per requested name and in the same order, so
        ' missing columns appear as Nothing.
        Return (From name In columnNames Select row.GetValue(name)).ToList

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ContainsColumn(row As DataRow, name As String) As Boolean
        ' A Nothing row gives False instead of throwing.
        Return row IsNot Nothing AndAlso row.Table.ContainsColumn(name)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function PrimaryKeyColumns(dt As DataTable) As IEnumerable(Of DataColumn)
        Return dt.PrimaryKey
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function PrimaryKeyColumn(dt As DataTable) As DataColumn
        ' Enumerable.Single throws when the table has no primary key or a composite one, so this
        ' is only for single-column keys.
        Return dt.PrimaryKeyColumns.Single
    End Function

    <Runtime.CompilerServices.Extension>
    Friend Function AllColumns(dt As DataTable) As IEnumerable(Of DataColumn)
        Return (From dc As DataColumn In dt.Columns).ToList
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub SetAllRowsAsAdded(dt As DataTable)

        For Each dr As DataRow In dt.Rows
            ' DataRow.SetAdded only accepts rows in the Unchanged state, so rows already Added are
            ' skipped. Afterwards every remaining row reports Added to change-tracking consumers.
            If dr.RowState <> DataRowState.Added Then
                dr.SetAdded()
            End If
        Next

    End Sub


    ''' <summary>
    ''' Checks whether a set of columns identifies each row, and counts the distinct value
    ''' combinations. All work is done once, in the constructor.
    ''' </summary>
    Public Class UniqueCandidatesResult

        Public ReadOnly Property DistinctValuesCount As Integer
        Public ReadOnly Property AreUniqueCandidates As Boolean
        Public ReadOnly Property Columns As IEnumerable(Of DataColumn)
        Public ReadOnly Property DataTable As DataTable

        Friend Sub New(dt As DataTable, columns As IEnumerable(Of DataColumn))
            _Columns = columns
            _DataTable = dt
            ' The results are computed here, so the read-only properties are final as soon as the
            ' object exists.
            CheckCandidates()
        End Sub

        Private Sub CheckCandidates()

            Dim dv As DataView = Me.DataTable.DefaultView

            ' Sorts the table's shared DefaultView, for example "A ASC, B ASC". Equal combinations
            ' then sit next to each other. This changes the DefaultView sort for every other user
            ' of the table.
            dv.Sort = String.Join(", ", Columns.Select(Function(col) $"{col.ColumnName} ASC"))

            _AreUniqueCandidates = True
            _DistinctValuesCount = 0

            ' An empty table reports unique with a count of 0.
            If DataTable.Rows.Count > 0 Then

                Dim previousView As DataRowView = dv(0)
                Dim currentView As DataRowView

                _DistinctValuesCount += 1

                ' Each sorted row is compared with the last distinct row seen. Sorted keys 1, 1, 2
                ' give a count of 2 and AreUniqueCandidates = False.
                For i As Integer = 1 To dv.Count - 1

                    currentView = dv(i)

                    If AreRowsValuesEqual(previousView.Row, currentView.Row) Then

                        _AreUniqueCandidates = False

                    Else

                        previousView = currentView
                        _DistinctValuesCount += 1

                    End If
                Next
            End If
        End Sub

        Private Function AreRowsValuesEqual(row1 As DataRow, row2 As DataRow) As Boolean
            ' Rows match only when every chosen column is equal according to CronoConvert.IsEqual.
            Return (From col In Columns Select CronoConvert.IsEqual(row1(col), row2(col))).All(Function(v) v)
        End Function

    End Class


    <Runtime.CompilerServices.Extension>
    Public Function CheckUniqueCandidates(dt As DataTable, columns As IEnumerable(Of DataColumn)) As UniqueCandidatesResult
        Return New UniqueCandidatesResult(dt, columns)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function AreUniqueCandidates(dt As DataTable, columns As IEnumerable(Of DataColumn)) As Boolean
        Return dt.CheckUniqueCandidates(columns).AreUniqueCandidates
    End Function


    <Runtime.CompilerServices.Extension>
    Public Sub ImportRows(dt As DataTable, rows As IEnumerable(Of DataRow))
        For Each row As DataRow In rows
            Try
                ' DataTable.ImportRow copies the values and the row state. Any exception is
                ' rethrown unchanged, so the first failing row stops the import and the rows
                ' before it stay imported.
                dt.ImportRow(row)
            Catch ex As Exception
                Throw
            End Try
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub ImportRows(dt As DataTable, tables As IEnumerable(Of DataTable))
        For Each other As DataTable In tables
            dt.ImportRows(other.DataRows)
        Next
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function ConcatenateTables(tables As IEnumerable(Of DataTable), context As EngineContext) As DataTable

        ' Tables without rows take no part; the first non-empty table becomes the result and
        ' receives the rows of the others.
        Dim dts As List(Of DataTable) = (From t In tables Where t.DataRows.Count > 0).ToList

        Dim r As DataTable = dts.FirstOrDefault

        ' No admite columnas nvarchar con long > 4000 y para nvarchar max necesitamos -1
        For Each dc As DataColumn In (r?.DataColumns).EmptyIfNull()
            If dc.DataType Is GetType(String) Then
                ' Reads the MaxLength of the same-named column in each non-empty table and ignores
                ' tables that lack the column.
                Dim maxLength = (From d In dts Let c = d.GetColumnByName(dc.ColumnName) Where c IsNot Nothing Select length = c.MaxLength)
                ' Lengths 50 and 200 give 200. If any table has -1 (unlimited), the result is -1,
                ' so every imported string fits.
                dc.MaxLength = If(maxLength.Min = -1, -1, maxLength.Max)
            End If
        Next

        ' When every table is empty, the first input table is returned unchanged, or Nothing if
        ' the input has no tables.
        If r Is Nothing Then

            r = tables.FirstOrDefault

        ElseIf context Is Nothing Then

            ' Skips the first table because it is r itself.
            r.ImportRows(dts.Skip(1))

        Else

            ' With an engine context, the same import is wrapped in a log message that reports the
            ' final row count.
            Using logMessage = context.StartText(Language.Literals.ConcatenateTables)
                r.ImportRows(dts.Skip(1))
                logMessage.Finish(String.Format(Language.Literals.ConcatenateTablesParenthesesParameterRecords, r.DataRows.Count))
            End Using

        End If

        Return r

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function Aggregate(dc As DataColumn, agg As AggregationTypes, Optional rows As IEnumerable(Of DataRow) = Nothing) As Object
        ' Dispatches to the DataColumn aggregate of the same name. rows is passed through
        ' unchanged, including Nothing.
        If agg = AggregationTypes.Sum Then
            Return dc.Sum(rows)
        ElseIf agg = AggregationTypes.Avg Then
            Return dc.Avg(rows)
        ElseIf agg = AggregationTypes.Max Then
            Return dc.Max(rows)
        ElseIf agg = AggregationTypes.Min Then
            Return dc.Min(rows)
        ElseIf agg = AggregationTypes.Count Then
            Return dc.Count(rows)
        Else
            ' An aggregation type not handled above gives Nothing.
            Return Nothing
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TableToText(dt As DataTable) As String
        Dim sb As New System.Text.StringBuilder
        ' One line per row. Null cells are dropped rather than left blank, so a value's position
        ' in the line does not identify its column.
        For Each row As DataRow In dt.DataRows
            Dim values As List(Of String) = (From dc As DataColumn In dt.Columns
                                             Where Not row.IsNull(dc)
                                             Select row.GetItem(Of String)(dc)).ToList
            sb.AppendLine(values.Join(" "))
        Next
        Return sb.ToString
    End Function


    '==========================================================
    ' DICTIONARY
    '==========================================================

    <Runtime.CompilerServices.Extension>
    Public Function ToStringDictionary(dr As DataRow) As StringDictionary(Of Object)
        Dim d As New StringDictionary(Of Object)
        For Each c As DataColumn In dr.Table.Columns
            d.Add(c.ColumnName, dr(c))
        Next
        Return d
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToDictionary(dr As DataRow) As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For Each c As DataColumn In dr.Table.Columns
            ' Values go through ItemOrNothing, whereas ToStringDictionary stores the raw cell
            ' including DBNull.
            d.Add(c.ColumnName, dr.ItemOrNothing(c))
        Next
        Return d
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToRenreVoPredicate(row As DataRow) As String
        Return row.ToStringDictionary.ToRenreVoPredicate
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TableIdentifier(dt As DataTable) As IIdentifier
        ' The DataSet name serves as the schema. A table with no DataSet gets no schema.
        Dim schema As String = dt.DataSet?.DataSetName
        ' Names starting with "#" are treated as temporary tables and never get a schema.
        If dt.TableName.StartsWith("#") Then schema = Nothing
        Return dt.TableName.ToTableIdentifier(schema)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub SetTableName(dt As DataTable, id As IIdentifier)

        dt.RenameTable(id)

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub RenameTable(dt As DataTable, id As IIdentifier)

        ' Renaming needs a DataSet to carry the schema, so one is created if the table has none.
        AssignDataSet(dt)
        With dt.DataSet
            ' The DataSet name is the schema for every table in it. Renaming is therefore refused
            ' when the DataSet holds other tables.
            If .Tables.Count <> 1 Then Throw New NotImplementedException
            ' An empty or missing schema becomes "dbo", which TableIdentifier later reads back.
            .DataSetName = id.Schema.NullIfEmpty.IfIsNull("dbo")
            dt.TableName = id.Name
        End With

    End Sub


    <Runtime.CompilerServices.Extension>
    Public Sub RenameTable(dt As DataTable, newName As String)

        dt.TableName = newName

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub RenameTable(ds As DataSet, oldName As String, newName As String)

        ' SingleOrDefault throws if several tables match the name. No match makes the call a
        ' no-op.
        Dim table As DataTable = (From d As DataTable In ds.Tables Where d.TableName = oldName).SingleOrDefault

        If table Is Nothing Then Exit Sub

        table.RenameTable(newName)

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function RowTo(Of T)(row As DataRow) As T

        ' T is created with InvokeConstructor before any value is copied, so T must be
        ' constructible that way.
        Dim r As T = GetType(T).InvokeConstructor

        Dim properties As List(Of Reflection.PropertyInfo) = r.GetType.GetAllProperties
        With row.Table
            For Each p In properties
                ' Properties are matched by exact property name via GetColumnByName; properties
                ' without a column keep their initial value.
                Dim dc As DataColumn = .GetColumnByName(p.Name)
                If dc IsNot Nothing Then
                    If Not row.IsNull(dc) Then
                        Dim o = row(dc)
                        ' Null cells are skipped. Other values are assigned as stored, with no
                        ' conversion, so the property type must accept the cell's type or
                        ' PropertyInfo.SetValue throws.
                        p.SetValue(r, o)
                    End If
                End If
            Next
        End With

        Return r

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToCSV(dt As DataTable, Optional separator As Char = ",") As String

        Dim sb As New System.Text.StringBuilder
        ' A header stored on the table wins over the generated one; the generated header joins the
        ' column names with the separator.
        Dim sHeader As String = dt.GetCsvHeader
        If sHeader Is Nothing Then sHeader = (From c In dt.DataColumns Select c.ColumnName).Join(separator)
        sb.AppendLine(sHeader)

        For Each dr As DataRow In dt.DataRows
            ' Deleted rows are left out, since their current values cannot be read.
            If Not dr.IsDeleted Then
                Dim li As New List(Of String)
                For Each dc As DataColumn In dr.Table.DataColumns
                    Dim s As String = dr.ToCSV(dc)
                    ' A value is wrapped in quotes only when it contains the separator itself.
                    If s.Contains(separator) Then s = s.EntrecomillaDoble
                    li.Add(s)
                Next
                sb.AppendLine(li.Join(separator))
            End If
        Next

        Return sb.ToString

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToHierarchicalCSV(dt As DataTable, buildInfo As CsvToTableBuilder) As String

        ' The separator defaults to ";" when the builder does not supply one.
        Dim separador As String = buildInfo.SeparadorEfectivo.IfIsNull(";")
        ' Output starts at the column after IndexHierarchyColumnName. If that column is missing,
        ' IndexOf gives -1, so indexCol becomes 0 and every column is written.
        Dim indexCol As Integer = dt.Columns.IndexOf(buildInfo.IndexHierarchyColumnName) + 1

        Dim sb As New System.Text.StringBuilder
        Dim sHeader As String = dt.GetCsvHeader
        If sHeader Is Nothing Then sHeader = (From c In dt.DataColumns Where c.ColumnIndex >= indexCol Select c.ColumnName).Join(separador)
        sb.AppendLine(sHeader)

        Dim indexColumn As DataColumn = dt.GetColumnByName(buildInfo.IndexColumnName)
        Dim parentIndexColumn As DataColumn = dt.GetColumnByName(buildInfo.ParentIndexColumnName)
        Dim dicLevels As New Dictionary(Of Integer, Integer)

        For Each dr As DataRow In dt.DataRows
            If Not dr.IsDeleted Then
                ' dicLevels is shared across all rows so parent levels found once are reused.
                Dim level As Integer = dr.FindHierarchyLevel(indexColumn, parentIndexColumn, dicLevels)
                Dim li As New List(Of String)
                For i As Integer = indexCol To dt.Columns.Count - 1
                    Dim dc As DataColumn = dt.Columns(i)
                    Dim s As String = dr.ToCSV(dc)
                    If s.Contains(separador) Then s = s.EntrecomillaDoble
                    li.Add(s)
                Next
                ' The line is prefixed with the hierarchy mark repeated once per level. A row at
                ' level 2 gets the mark twice; a root row gets none.
                Dim levelText As String = String.Concat(Enumerable.Repeat(buildInfo.HierarchicalMark, level))
                sb.AppendLine(levelText & li.Join(separador))
            End If
        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns a row's depth by following its parent index up to a row with a null parent, which is
    ''' level 0. For ids 1 (no parent), 2 (parent 1) and 3 (parent 2) the levels are 0, 1 and 2.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Private Function FindHierarchyLevel(row As DataRow, indexColumn As DataColumn, parentIndexColumn As DataColumn, dicLevels As Dictionary(Of Integer, Integer)) As Integer

        ' A parent index that matches no row also gives level 0, as does a null parent.
        Dim other As Object = row(parentIndexColumn)
        If other Is DBNull.Value Then
            Return 0
        Else

            Dim otherIndex As Integer = CInt(other)
            ' The cache maps a parent's index to the level of its children, which is the parent's
            ' level plus one, so a hit is already this row's level.
            If dicLevels.ContainsKey(otherIndex) Then
                Return dicLevels(otherIndex)
            Else

                ' Finds the parent by a linear scan, comparing the index column with the parent
                ' index as an Integer.
                Dim otherRow As DataRow = row.Table.DataRows.FirstOrDefault(Function(r) r(indexColumn) = otherIndex)
                If otherRow Is Nothing Then
                    Return 0
                Else

                    Dim otherLevel As Integer = otherRow.FindHierarchyLevel(indexColumn, parentIndexColumn, dicLevels) + 1
                    ' Stores the children's level under the parent's index, which is the key the
                    ' lookup above uses.
                    dicLevels.Add(otherRow(indexColumn), otherLevel)

                    Return otherLevel

                End If

            End If

        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Private Function ToCSV(row As DataRow, col As DataColumn) As String
        ' Formats one cell by the column's data type. Null cells become an empty string and
        ' strings are put on one line.
        Dim t As Type = col.DataType
        If row.IsNull(col) Then
            Return ""
        ElseIf t Is GetType(String) Then
            Return row.GetItem(Of String)(col).EnUnaLinea
        ElseIf t Is GetType(Double) Then
            Return row.GetItem(Of Double)(col).toNeutralFormat
        ElseIf t Is GetType(Decimal) Then
            Return row.GetItem(Of Decimal)(col).toNeutralFormat
        ElseIf t Is GetType(Integer) Then
            Return row.GetItem(Of Integer)(col).ToString
        ElseIf t Is GetType(Date) Then
            Return row.GetItem(Of Date)(col).toIsoFormat
        Else
            ' Any other data type, Boolean for example, throws, so ToCSV fails on the first
            ' non-null cell of such a column.
            Throw New NotImplementedException
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToDictionaryOfDictionaryList(ds As DataSet) As Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        Dim d As New Dictionary(Of String, List(Of Dictionary(Of String, Object)))
        For Each dt As DataTable In ds.Tables
            ' Keyed by table name; Dictionary.Add throws when two tables in the DataSet share a
            ' name.
            d.Add(dt.TableName, dt.ToDictionaryList)
        Next
        Return d
    End Function

    '==========================================================
    ' JSON
    '==========================================================

    <Runtime.CompilerServices.Extension>
    Public Function ToJsonNode(rows As IEnumerable(Of DataRow), type As DataItemType) As JsonNode

        ' The array shapes accept any number of rows. The single-value shapes below need at most
        ' one row.
        If type = DataItemType.JsonArrayText Or type = DataItemType.JsonArrayValues Then
            Return rows.ToJsonArray(type)
        ElseIf rows.Count = 0 Then
            Return Nothing
        Else

            ' Count enumerates rows. Together with Single below, the sequence is enumerated more
            ' than once.
            If rows.Count > 1 Then Throw New CronoException(Language.Literals.CannotCreateASingleObjectBecauseTheQueryReturnsMultipleRows)

            If type = DataItemType.JsonObject Then
                Return rows.Single.ToJsonObject()
            ElseIf type = DataItemType.Json Then
                Dim row As DataRow = rows.Single
                ' The value comes from the first column not hidden by VisibleJsonColumns. First
                ' throws if every column is hidden.
                Dim dc As DataColumn = row.Table.VisibleJsonColumns.First
                Return row.ToJsonValue(dc)
            ElseIf type = DataItemType.HttpResponse Then

                ' Captures the start time before the request, so the reported duration covers the
                ' whole fetch.
                Dim duration As DateTime = DateTime.Now
                ' The single row's first cell is used as the URL to request.
                Dim hm As HttpResponseMessage = rows.Single.ToHttpResponseMessage()

                Dim r As New JsonObject
                r.Add("StatusCode", CInt(hm.StatusCode))
                r.Add("ContentLength", hm.ContentLengthHeader)
                r.Add("ContentType", hm.Content?.ContentType?.ToString())
                r.Add("Duration", duration.MilisecondsElapsed)

                Return r

            Else

                Throw New NotImplementedException

            End If

        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Friend Function ToHttpResponseMessage(row As DataRow) As HttpResponseMessage

        ' The first cell of the row is taken as the request URL.
        Dim uri As Uri = row(0).ToString.toUri
        Dim response As HttpResponseMessage
        Try
            ' Waits synchronously for the response, then copies only its status code and content
            ' into a new message.
            response = SyncResult(uri.GetResponseAsync)
            Return New HttpResponseMessage With {
            .StatusCode = response.StatusCode,
            .Content = response.Content
        }
        Catch ex As CronoWebException
            ' A CronoWebException carries a response, and that response is returned as the result
            ' instead of an exception.
            Return ex.Response
        End Try


    End Function

    <Runtime.CompilerServices.Extension>
    Private Function VisibleJsonColumns(dt As DataTable) As IEnumerable(Of DataColumn)
        ' Columns whose lower-cased name starts with "_hash" are left out of all JSON output.
        Return dt.DataColumns.Where(Function(dc) dc.ColumnName.ToLower.StartsWith("_hash") = False)
    End Function

    <Runtime.CompilerServices.Extension>
    Private Function ToJsonArray(rows As IEnumerable(Of DataRow), type As DataItemType) As JsonArray

        Dim r As New JsonArray
        ' The value column comes from the first row's table. With no rows the null-conditional
        ' gives Nothing and the loop never runs, so the result is an empty array.
        Dim dc As DataColumn = rows.FirstOrDefault?.Table.VisibleJsonColumns.First

        For Each row As DataRow In rows

            Dim n As JsonNode
            If type = DataItemType.JsonArrayText Then
                n = row.ToJsonObject()
            ElseIf type = DataItemType.JsonArrayValues Then
                n = row.ToJsonValue(dc)
            Else
                Throw New NotExpectedException
            End If
            r.Add(n)

        Next
        Return r
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToJsonObject(dr As DataRow) As JsonObject

        Dim jo As New JsonObject
        For Each dc As DataColumn In dr.Table.VisibleJsonColumns

            ' Miramos si la columna tiene child relation
            Dim childRelation As DataRelation = dc.GetExtendedProperty(Of DataRelation)(TableExtendeProperties.JsonData)
            Dim jsonNode As JsonNode
            ' The JsonDataType property chooses the shape of the child result (object, value or
            ' array), and ToJsonNode recurses into those child rows.
            If childRelation IsNot Nothing Then

                Dim metodoExposicion As DataItemType = dc.GetExtendedProperty(Of DataItemType)(TableExtendeProperties.JsonDataType)
                jsonNode = dr.GetChildRows(childRelation).ToJsonNode(metodoExposicion)

            Else
                ' Plain columns become JSON values from ItemOrNothing; a Nothing node is written
                ' to the object as JSON null.
                jsonNode = JsonValue.Create(dr.ItemOrNothing(dc))
            End If

            jo(dc.ColumnName) = jsonNode
        Next

        Return jo

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToJsonValue(dr As DataRow, dc As DataColumn) As JsonValue
        Return JsonValue.Create(dr.ItemOrNothing(dc))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToDictionaryList(dt As DataTable) As List(Of Dictionary(Of String, Object))
        Dim ld As New List(Of Dictionary(Of String, Object))
        For Each dr As DataRow In dt.DataRows
            ld.Add(dr.ToDictionary)
        Next
        Return ld
    End Function

    '==========================================================
    ' COLUMN FORMAT
    '==========================================================

    <Runtime.CompilerServices.Extension>
    Public Function ToColumnFormatDicionary(dt As DataTable) As Dictionary(Of String, ColumnFormat)
        Dim d As New Dictionary(Of String, ColumnFormat)
        For Each dc As DataColumn In dt.DataColumns
            Dim cf As New ColumnFormat(dc)
            d.Add(dc.ColumnName, cf)
        Next
        Return d
    End Function


    ''' <summary>
    ''' Devuelve las Dt ordenadas según los IColumnDef, basándose en <see cref="IOrderedRow.OrderValue"/>
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="sortColumns"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function SortedDataRows(dt As DataTable, sortColumns As IEnumerable(Of IDisplayColumn)) As IEnumerable(Of DataRow)
        ' A Nothing or empty sort list returns the rows in table order.
        If sortColumns.IsNullOrEmpty Then
            Return dt.DataRows
        Else
            ' The first sort column sets the primary order and each further column is chained as a
            ' then-by, in list order.
            Dim r As IOrderedEnumerable(Of DataRow) = New OrderRowsByColumnSelector(sortColumns.First).Sort(dt.DataRows)
            For i As Integer = 1 To sortColumns.Count - 1
                Dim selector = New OrderRowsByColumnSelector(sortColumns.ElementAt(i))
                r = selector.SortThen(r)
            Next
            Return r
        End If
    End Function

    ''' <summary>
    ''' Devuelve las Dt ordenadas según los IColumnDef, basándose en <see cref="IOrderedRow.OrderValue"/>
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="allColumns"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function SortedDataRowsForChart(dt As DataTable, allColumns As IEnumerable(Of IDisplayColumn), argumentsSwapped As Boolean) As IEnumerable(Of DataRow)

        ' With no explicit sort columns, the chart is sorted by its first effective dimension.
        Dim sortColumns As List(Of IDisplayColumn) = allColumns.SortingColumns.ToList
        Dim firstDimension As IDisplayColumn = allColumns.FirstEffectiveDimension(argumentsSwapped)
        Dim allDimensions = allColumns.Dimensions

        If sortColumns.Count = 0 AndAlso firstDimension IsNot Nothing Then sortColumns = New List(Of IDisplayColumn) From {firstDimension}

        Dim firstSortColumn As IDisplayColumn = sortColumns.FirstOrDefault
        ' The special path needs more than one dimension and a measure as the first sort key. Rows
        ' are then grouped by the first dimension and ordered by each group's total.
        If allDimensions.Count > 1 AndAlso firstSortColumn IsNot Nothing AndAlso firstSortColumn.IsMeasure Then

            Dim argument As String = firstDimension.FieldName
            Dim sortField As String = firstSortColumn.FieldName

            ' Each measure value is converted with CInt before summing, so fractional measures are
            ' rounded, and null cells are skipped.
            Dim grouped = From r As DataRow In dt.Rows
                          Group r By [Key] = r(argument) Into Group
                          Select [Key],
                                 Suma = (From row In Group
                                         Let value = row(sortField)
                                         Where value IsNot DBNull.Value
                                         Select value).Sum(Function(v) CInt(v)),
                                 Count = Group.Count

            ' Groups are ranked by ascending total. For A with measures 5 and 3 and B with 1, the
            ' totals are A = 8 and B = 1, so B comes first.
            Dim argumentsInOrder As List(Of Object) = (From g In grouped Order By g.Suma Select g.Key).ToList

            ' Rows follow their group's rank, then their own measure value; a null measure becomes
            ' Nothing and sorts first within its group. The example gives B1, A3, A5.
            Dim rows As IEnumerable(Of DataRow) = From r As DataRow In dt.Rows
                                                  Let argumento = r(argument)
                                                  Let orderValue = If(r(sortField) Is DBNull.Value, Nothing, r(sortField))
                                                  Order By argumentsInOrder.IndexOf(argumento), orderValue
                                                  Select r
            ' Descending reverses the whole sequence, giving A5, A3, B1.
            If firstSortColumn.SortMode = OrderMode.Desc Then rows = rows.Reverse

            Return rows

        ElseIf sortColumns.Count > 0 Then
            Return dt.SortedDataRows(sortColumns)
        Else
            Return dt.DataRows
        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub AddStringColumns(dt As DataTable, ParamArray names As String())
        For Each name As String In names
            dt.AddColumn(Of String)(name)
        Next
    End Sub

    '==========================================================
    ' EXTENDED PROPERTIES
    '==========================================================

    Public Enum TableExtendeProperties
        ''' <summary>
        ''' Each member's name is used through ToString as the extended-property key, so renaming a
        ''' member changes the key and old values are no longer found.
        ''' </summary>
        StringFormat
        TableSchema
        PartialResults
        RenreVo
        JsonData
        JsonDataType
        IsMeasure
        SqlDialect
        LocaleId
    End Enum

    <Runtime.CompilerServices.Extension>
    Public Sub SetExtendedProperty(Of T)(dt As DataTable, prop As TableExtendeProperties, value As T)
        ' The typed overloads turn the enum into its name and defer to the string-keyed
        ' extended-property calls.
        dt.SetExtendedProperty(prop.ToString, value)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetExtendedProperty(Of T)(dc As DataColumn, prop As TableExtendeProperties, value As T)
        dc.SetExtendedProperty(prop.ToString, value)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function GetExtendedProperty(Of T)(dc As DataColumn, prop As TableExtendeProperties) As T
        ' A column without the property gives Nothing, the default of T.
        Return dc.GetExtendedProperty(Of T)(prop.ToString, Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetExtendedProperty(Of T)(dt As DataTable, prop As TableExtendeProperties, Optional defaultValue As T = Nothing) As T
        ' A table can supply its own default for a missing property; without one the default is
        ' Nothing.
        Return dt.GetExtendedProperty(Of T)(prop.ToString, defaultValue)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function StringFormat(dc As DataColumn) As String

        Return dc.GetExtendedProperty(Of String)(ExtensionesDeDataTable.TableExtendeProperties.StringFormat)

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function AlignRight(dc As DataColumn) As Boolean

        ' Right alignment is chosen purely by whether the column type is numeric.
        Return dc.DataType.IsNumericType

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsMeasure(dc As DataColumn) As Boolean

        ' A missing IsMeasure property reads as Nothing and is treated as False.
        Dim value As Boolean? = dc.GetExtendedProperty(Of Boolean?)(ExtensionesDeDataTable.TableExtendeProperties.IsMeasure)
        Return value.HasValue AndAlso value.Value

    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ColumnIndex(dc As DataColumn) As Integer

        Return dc.Table.DataColumns.IndexOf(dc)

    End Function

    '==========================================================
    ' PROPIEDADES DE COLUMNA REFERENTES A LA EXPRESIÓN - PROPAGADAS DESDE LA QUERY
    '==========================================================

    ''' <summary>
    ''' Copia los valores de propiedades de columna extendidos desde la query (Formato de string, es medida, etc) al dt. Las columnas  no son necesarias y no las creará.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="query"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub UpdateExtendedPropertiesFrom(dt As DataTable, query As ICronoConsulta)
        For Each dc As DataColumn In dt.DataColumns
            ' Matches a query column by alias with EsEquivalente. SingleOrDefault throws if two
            ' query columns match the same table column.
            Dim col = query.Columns.SingleOrDefault(Function(c) c.Alias.EsEquivalente(dc.ColumnName))
            Dim cbi = TryCast(col?.Expression?.BusinessItem, ICommonBusinessItem)
            Dim stringFormat As String = cbi?.Format?.DisplayFormat

            ' Without a business format, a numeric column whose name contains "€" falls back to
            ' the .NET currency format with two decimals.
            If stringFormat Is Nothing AndAlso dc.ColumnName.Contains("€") AndAlso dc.DataType.IsNumericType Then
                stringFormat = "C2"
            End If

            ' Properties are only ever set here, never cleared, so values already on the column
            ' survive when the query has nothing to add.
            If stringFormat IsNot Nothing Then dc.SetExtendedProperty(TableExtendeProperties.StringFormat, stringFormat)

            ' IsMeasure is copied only when the expression states it; otherwise the column keeps
            ' what it had.
            Dim isMeasure As Boolean? = col?.Expression?.IsMeasure
            If isMeasure IsNot Nothing Then dc.SetExtendedProperty(TableExtendeProperties.IsMeasure, isMeasure)

        Next
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub UpdateExtendedPropertiesFrom(dt As DataTable, columns As IEnumerable(Of IDisplayColumn))

        For Each dc As DataColumn In dt.DataColumns

            ' Only the display format is copied in this overload; IsMeasure is left untouched.
            Dim col = columns.SingleOrDefault(Function(c) c.Alias.EsEquivalente(dc.ColumnName))
            Dim stringFormat As String = col?.Format?.DisplayFormat


            If stringFormat IsNot Nothing Then dc.SetExtendedProperty(TableExtendeProperties.StringFormat, stringFormat)

        Next
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function CreateTableRenreVo(dt As DataTable) As String
        ' Builds the statement from the table's identifier, which comes from its name and DataSet
        ' name.
        Return dt.TableIdentifier.CreateTableRenreVo(dt)
    End Function

    ''' <summary>
    ''' Establece claves primarias. No controla que haya cambiado el tipo de clave primaria, por tanto, 
    ''' establecer dos veces diferentes claves primarias de diferentes tipos en una tabla puede terminar in en una excepción. 
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="columnName"></param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension>
    Public Sub SetPrimaryKey(dt As DataTable, columnName As String)
        ' Every overload ends in the name-list version below.
        dt.SetPrimaryKey({columnName})
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetPrimaryKey(dt As DataTable, columns As IEnumerable(Of DataColumn))
        dt.SetPrimaryKey(columns.Select(Function(c) c.ColumnName))
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetPrimaryKey(dt As DataTable, column As DataColumn)
        dt.SetPrimaryKey(column.ColumnName)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetAsPrimaryKey(column As DataColumn)
        column.Table.SetPrimaryKey(column)
    End Sub


    <Runtime.CompilerServices.Extension>
    Public Sub SetPrimaryKey(dt As DataTable, columnNames As IEnumerable(Of String))

        ' Names are resolved with GetColumnByName. Assigning PrimaryKey makes the DataTable
        ' enforce uniqueness on those columns, and a Nothing list leaves the key unchanged.
        If columnNames IsNot Nothing Then dt.PrimaryKey = (From name As String In columnNames Select dt.GetColumnByName(name)).ToArray

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetAutomaticMaxLength(dt As DataTable)
        For Each col As DataColumn In dt.DataColumns
            ' Only string columns get a MaxLength, computed by DetectMaxLength.
            If col.DataType Is GetType(String) Then col.MaxLength = col.DetectMaxLength
        Next
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub SetValueForAllRows(Of T)(dc As DataColumn, value As T)
        For Each dr As DataRow In dc.Table.DataRows
            dr(dc) = value
        Next
    End Sub


    '==========================================================
    ' RELATIONS
    '==========================================================

    <Runtime.CompilerServices.Extension>
    Public Function DataConstraints(dt As DataTable) As IEnumerable(Of Constraint)
        Return From c As Constraint In dt.Constraints
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub AddForeignKeyConstraint(dt As DataTable, columnName As String, parentTable As DataTable)

        Try
            ' The parent must have exactly one key column. Failures from that or from adding the
            ' constraint are rethrown as a CronoException naming both tables.
            dt.Constraints.Add(New ForeignKeyConstraint(parentTable.PrimaryKeyColumn, dt.GetColumnByName(columnName)))
        Catch ex As Exception
            Throw New CronoException(String.Format(Language.Literals.UnexpectedProblemCreatingFKBetweenParameterAndParameter, dt.TableName, parentTable.TableName))
        End Try

    End Sub

    '==========================================================
    ' DataSource
    '==========================================================

    <Runtime.CompilerServices.Extension>
    Public Sub BulkInto(dt As DataTable, fullTableName As String, engine As EngineContext)

        ' A given name replaces the table identifier, which also renames its DataSet schema
        ' through RenameTable.
        If fullTableName IsNot Nothing Then dt.SetTableName(fullTableName.toIdentifier)
        ' Object columns holding only nulls are replaced by string columns before loading.
        FixObjectColumns(dt)
        ' The engine's connection must be a DatasourceSqlServer, or DirectCast throws. The target
        ' table is dropped and recreated as part of the bulk load.
        Call New BulkDataTableAction(DirectCast(engine.Connection, DatasourceSqlServer), dt, CleanTableMode.Drop).Execute(engine)

    End Sub


    <Runtime.CompilerServices.Extension>
    Public Sub FixObjectColumns(dt As DataTable)

        ' On an empty table every Object column counts as all-null, so each one is replaced.
        Dim invalidColumns As List(Of DataColumn) = (From dc As DataColumn In dt.DataColumns Where dc.DataType Is GetType(Object) AndAlso dt.AllRowsAreNulls(dc)).ToList

        ' The replacement column is added at the end, so those columns move to the last positions.
        ' Their values were all null, so no data is lost.
        For Each col As DataColumn In invalidColumns
            dt.Columns.Remove(col)
            dt.AddColumn(Of String)(col.ColumnName)

        Next

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function AllRowsAreNulls(dt As DataTable, dc As DataColumn) As Boolean
        ' Enumerable.All over no rows is True.
        Return dt.DataRows.All(Function(r) r.IsNull(dc))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub BulkInto(dt As DataTable, ds As IDataSource, Optional fullTableName As String = Nothing)

        If fullTableName IsNot Nothing Then dt.SetTableName(fullTableName.toIdentifier)

        ' The data source performs the load; unlike the engine overload, Object columns are passed
        ' as they are.
        ds.BulkDataTable(dt)

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function CopyWithoutObjectColumns(dt As DataTable) As DataTable

        ' DevExpress lanza una excepción si a la DataGrid se la hace un RefreshDataSource y en esa DataTable
        ' hay columnas de tipo DbNull. No parece ser un error suyo, sino conocido, en la versión 7.
        ' Cambiamos esto al tipo inicial en el momento que se puede.

        If Not dt.DataColumns.Any(Function(c) c.DataType Is GetType(Object)) Then

            ' No Object columns means the same instance is returned, not a copy.
            Return dt

        Else

            ' Clone copies only the schema. Column types can still change on an empty table, which
            ' they cannot once the table holds data.
            Dim r As DataTable = dt.Clone
            For Each dc As DataColumn In r.DataColumns
                If dc.DataType Is GetType(Object) Then
                    Dim originDc As DataColumn = dt.GetColumnByName(dc.ColumnName)
                    ' Each Object column takes the type inferred from the original column's
                    ' values.
                    dc.DataType = originDc.BestType
                End If
            Next

            ' Rows are copied into the retyped columns; a value that does not fit its new type
            ' makes the import throw.
            r.ImportRows(dt.DataRows)

            Return r

        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function BestType(dc As DataColumn) As Type

        ' A column that already has a specific type is returned as is; inference applies only to
        ' Object columns.
        If dc.DataType IsNot GetType(Object) Then Return dc.DataType

        ' Collects the runtime type of each non-null cell, evaluated lazily when the first type is
        ' read.
        Dim knowkRowsTypes = (From dr As DataRow In dc.Table.DataRows
                              Where Not dr.IsNull(dc)
                              Select dr, cellType = dr(dc).GetType
                              )
        Dim firstType As Type = (From a In knowkRowsTypes Select a.cellType).FirstOrDefault

        Dim first As DataRow = (From dr As DataRow In dc.Table.DataRows
                                Where Not dr.IsNull(dc) AndAlso TypeOf dr(dc) Is String
                                ).FirstOrDefault
        ' Any string cell makes the whole column String unless the first value already is one.
        ' Cells 5 and "x" give String.
        If first IsNot Nothing AndAlso firstType IsNot GetType(String) Then Return GetType(String)

        ' Otherwise the first non-null cell decides: cells 5 and 2.5 give Int32. An all-null
        ' column stays Object.
        Dim r As Type = firstType.IfIsNull(GetType(Object))

        Return r

    End Function


    <Runtime.CompilerServices.Extension>
    Public Function DataTypeNullNotNull(dc As DataColumn) As Type
        ' Columns that allow nulls report the nullable form of their type.
        Return If(dc.AllowDBNull,
                  dc.DataType.MakeNullable,
                  dc.DataType)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function HasPartialResults(dt As DataTable) As Boolean
        ' Tables without the flag count as complete.
        Return dt.GetExtendedProperty(Of Boolean)(TableExtendeProperties.PartialResults, False)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function RenreVo(dt As DataTable) As String
        Return dt.GetExtendedProperty(Of String)(TableExtendeProperties.RenreVo, Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function FullName(dt As DataTable) As String
        Return dt.TableIdentifier.FullName
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsPrimaryKey(dc As DataColumn) As Boolean
        ' True only when the column is one of its table's primary key columns.
        Return dc.Table.PrimaryKeyColumns.Contains(dc)
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function MergeUpsertRenreVo(dt As DataTable) As String

        ' The table must have an identifier, because its full name appears in the statement
        ' header.
        NotExpectedException.AssertIsNotNull(dt.TableIdentifier, "Problema imprevisto.")
        Dim sb As New Text.StringBuilder
        ' The header line is followed by the table's SELECT over its own rows. NO_ALTER is written
        ' literally in the header line.
        sb.AppendLine($"MERGE UPSERT {dt.FullName} NO_ALTER".NoTranslate)
        sb.AppendLine(dt.SelectRenreVo)
        Return sb.ToString

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MergeUpdateRenreVo(dt As DataTable) As String

        NotExpectedException.AssertIsNotNull(dt.TableIdentifier, "Problema imprevisto.")
        Dim sb As New Text.StringBuilder
        sb.AppendLine($"MERGE UPDATE {dt.FullName} NO_ALTER".NoTranslate)
        sb.AppendLine(dt.SelectRenreVo)
        Return sb.ToString

    End Function
    <Runtime.CompilerServices.Extension>
    Public Function InsertRenreVo(dt As DataTable) As String

        NotExpectedException.AssertIsNotNull(dt.TableIdentifier, "Problema imprevisto.")
        Dim sb As New Text.StringBuilder
        sb.AppendLine($"INSERT INTO {dt.FullName}".NoTranslate)
        sb.AppendLine(dt.SelectRenreVo)
        Return sb.ToString

    End Function

    ''' <summary>
    ''' The rows of the table as a RenreVo query: SELECT * FROM ROWS ((value AS column, ...), (value, ...)) AS table. An
    ''' empty table gives one row of typed NULLs that WHERE 1=0 leaves out, so its columns keep their types.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function TableToRenreVo(dt As DataTable) As String
        ' Every row lists all columns in table order. Only the first tuple carries the column
        ' aliases, for example "(v1 AS id, v2 AS name)" followed by "(v3, v4)".
        Dim columns = dt.DataColumns.ToList
        ' An unnamed table is aliased "t".
        Dim alias_ = If(String.IsNullOrEmpty(dt.TableName), "t", dt.TableName).EncorchetaSiToca
        Dim rows As New List(Of String)
        For Each row As DataRow In dt.DataRows
            ' isFirst is captured per row, so only the first tuple's values get " AS column".
            Dim isFirst = rows.Count = 0
            rows.Add("(" & columns.Select(Function(dc) SydadexSerialize(If(row.IsNull(dc), DBNull.Value, row(dc))) &
                                                     If(isFirst, $" AS {dc.ColumnName.EncorchetaSiToca}", "")).JoinComma & ")")
        Next
        ' With no rows, one tuple of typed NULL casts carries the column types and WHERE 1=0
        ' removes it.
        If rows.Count = 0 Then
            rows.Add("(" & columns.Select(Function(dc) $"CAST(NULL AS {dc.DataType.SqlServerType}) AS {dc.ColumnName.EncorchetaSiToca}").JoinComma & ")")
            Return $"SELECT * FROM ROWS ({rows.Single}) AS {alias_} WHERE 1=0"
        End If
        Return $"SELECT * FROM ROWS ({rows.JoinCommaLines}) AS {alias_}"
    End Function

    ''' <summary>
    ''' A text column that holds lists of comma-separated items (some cell has a comma): the one UnpivotTable splits.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsCsvArray(dc As DataColumn) As Boolean
        ' Scans rows only until the first non-null cell that contains a comma.
        Return dc.DataType Is GetType(String) AndAlso
            dc.Table.DataRows.Any(Function(row) Not row.IsNull(dc) AndAlso CStr(row(dc)).Contains(","))
    End Function

    <Runtime.CompilerServices.Extension>
    Private Function SelectRenreVo(dt As DataTable) As String
        Dim sb As New Text.StringBuilder

        sb.AppendLine("SELECT")
        ' Primary key columns are prefixed with "#" in the SELECT list; for key Id and column Name
        ' the list is "#Id, Name", one name per line.
        Dim columnsNames As IEnumerable(Of String) = (From dc In dt.DataColumns Select If(dc.IsPrimaryKey(), "#", "") & dc.ColumnName.EncorchetaSiToca)
        sb.AppendLine(columnsNames.JoinCommaLines.Tabulado)

        sb.Append(dt.TableToRenreVo)

        Return sb.ToString
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function DeletedRows(dt As DataTable) As IEnumerable(Of DataRow)
        ' Deleted rows keep only their original values. Reading them through the default version
        ' throws, so consumers must ask for DataRowVersion.Original.
        For Each row As DataRow In dt.Select(Nothing, Nothing, DataViewRowState.Deleted)
            Yield row
        Next
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function UnpivotTable(source As DataTable) As DataTable

        Dim pk = source.PrimaryKey
        ' Each output row copies the primary key of its source row, so a key is required.
        If pk.IsEmpty Then Throw New CronoException(Language.Literals.TheTableMustHaveAPrimaryKeyPKToBeAbleToPerformAUnpivotOperation)

        Dim dcs As List(Of DataColumn) = (From dc In source.DataColumns Where dc.IsCsvArray).ToList
        ' Exactly one string column containing a comma is allowed as the column to split.
        If dcs.Count <> 1 Then Throw New CronoException(Language.Literals.TheTableMustHaveExactlyOneCSVColumnInOrderToPerformAUnpivot)

        Dim csvData As DataColumn = dcs.Single
        Dim r As New DataTable

        ' The output has the key columns with their original types plus the text column. No
        ' primary key is set on it, because keys repeat.
        For Each dc As DataColumn In pk
            Dim cNew As New DataColumn(dc.ColumnName, dc.DataType)
            r.Columns.Add(cNew)
        Next
        r.AddColumn(Of String)(csvData.ColumnName)

        For Each row As DataRow In source.DataRows
            ' A null or empty cell produces no output rows.
            Dim csv As String = row.GetItem(Of String)(csvData).NullIfEmpty
            If csv IsNot Nothing Then
                ' Each comma-separated item gives one row, not trimmed. Key 1 with "a,b" gives
                ' (1,"a") and (1,"b"), and "a, b" gives a second item " b".
                For Each s In csv.Split(",")
                    Dim drNew As DataRow = r.NewRow
                    For Each dc In pk
                        drNew(dc.ColumnName) = row(dc.ColumnName)
                    Next
                    drNew(csvData.ColumnName) = s
                    r.Rows.Add(drNew)
                Next
            End If
        Next

        Return r

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsRowEqualAs(row1 As DataRow, row2 As DataRow) As Boolean
        ' Rows from different tables are never equal, even if their values match.
        If row2.Table IsNot row1.Table Then Return False
        For Each dc In row1.Table.DataColumns
            ' Object.Equals compares boxed values by value, and two null cells are equal because
            ' both hold DBNull.Value.
            If Not Object.Equals(row1(dc), row2(dc)) Then Return False
        Next
        Return True
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub SetSqlDialect(dt As DataTable, sqlDialect As Sydadex.Sql.SqlDialect)
        ' Stored under the key "SqlDialect", which is the same name as the TableExtendeProperties
        ' member.
        dt.SetExtendedProperty(Of Sydadex.Sql.SqlDialect)("SqlDialect", sqlDialect)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function GetSqlDialect(dt As DataTable) As Sydadex.Sql.SqlDialect
        ' Read back as text and parsed into the enum. A table without the property reports
        ' SqlDialect.None.
        Dim r = dt.GetExtendedProperty(Of String)("SqlDialect")
        Return If(r Is Nothing, SqlDialect.None, r.ToEnum(Of SqlDialect))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetSqlDialect(dc As DataColumn) As Sydadex.Sql.SqlDialect
        Return dc.Table.GetSqlDialect
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetSqlDialect(row As DataRow) As Sydadex.Sql.SqlDialect
        Return row.Table.GetSqlDialect
    End Function


End Module
