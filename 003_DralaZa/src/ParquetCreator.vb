' Writes the rows of a source query into a Parquet file. The constructor turns a schema DataTable
' into a Parquet schema, skipping columns with no Parquet field, and opens a writer on the target
' file. Execute allocates one typed list per data field and runs the query with LoadRow as the row
' handler, which appends values and flushes a row group every 50,000 rows. After the query it
' flushes the remaining rows. Dispose then closes the writer and the stream.
Imports System.Collections
Imports System.Collections.Generic
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql
Imports Parquet
Imports Parquet.Data
Imports Parquet.Schema

Friend Class ParquetCreator
	Implements IDisposable

	''' <summary>
	''' Each flush writes up to this many rows as one row group. For example, 120,000 rows become
	''' groups of 50,000, 50,000 and 20,000.
	''' </summary>
	Private Const ROW_GROUP_SIZE As Integer = 50000

	Private ReadOnly ParquetSchema As ParquetSchema
	Private ReadOnly FileStream As IO.Stream
	Private ReadOnly ParquetWriter As ParquetWriter
	''' <summary>
	''' Keyed by field name. Each list's element type matches its field's CLR type, and WriteColumn
	''' picks the write overload from that type.
	''' </summary>
	Private ColumnBuffers As Dictionary(Of String, IList)
	Private TotalProcessedRowCount As Integer = 0
	''' <summary>
	''' Counts rows in the current group. TotalProcessedRowCount holds the sum of the rows already
	''' flushed.
	''' </summary>
	Private ProcessedRowCount As Integer = 0
	Private ColumnMap As List(Of ColumnMapItem)

	Sub New(schemaTable As DataTable, saveFile As IO.FileInfo, logger As Logger)
		Dim sqlDialect = schemaTable.GetSqlDialect

		Dim parquetFields As New List(Of Field)
		For Each row In schemaTable.DataRows
			Dim parquetField = New SchemaColumn(row, sqlDialect).ToParquetField(logger)
			If parquetField Is Nothing Then Continue For
			parquetFields.Add(parquetField)
		Next

		ParquetSchema = New ParquetSchema(parquetFields)
		FileStream = saveFile.StreamForWriting
		' The async writer creation is waited on synchronously, so the constructor returns with
		' the writer ready.
		ParquetWriter = Parquet.ParquetWriter.CreateAsync(ParquetSchema, FileStream).Result
	End Sub

	Public Sub Execute(query As IStatement, sourceConnection As IDataSource, engine As EngineContext)

		ColumnBuffers = New Dictionary(Of String, IList)
		For Each columna As DataField In ParquetSchema.GetDataFields
			' Parquet.Net gives text and binary columns as ReadOnlyMemory; they are buffered as String and Byte().
			Dim ClrType = If(columna.ClrType Is GetType(ReadOnlyMemory(Of Char)), GetType(String), If(columna.ClrType Is GetType(ReadOnlyMemory(Of Byte)), GetType(Byte()), columna.ClrType))
			' Nullable fields get Nullable(Of T) lists so that Nothing can be stored for nulls.
			If columna.IsNullable Then ClrType = ClrType.MakeNullable
			Dim listType = GetType(List(Of )).MakeGenericType(ClrType)
			ColumnBuffers.Add(columna.Name, CType(Activator.CreateInstance(listType), IList))
		Next

		' Ejecuto la consulta
		Dim action As New QueryExecutionAction(sourceConnection, query)
		action.RowDataReaderHandler = AddressOf LoadRow
		action.ExecuteQuery(engine)

		' Queda una última tanda de registros
		FlushRowGroup(engine.Logger)
	End Sub

	Public Sub LoadRow(dt As DataTable, row As Object(), engine As EngineContext)

		' The map is built on the first row because column positions are only known from the
		' reader's DataTable. Every schema field must exist by name in that table.
		If ColumnMap Is Nothing Then
			ColumnMap = ParquetSchema.GetDataFields _
				.Select(
					Function(field) New ColumnMapItem With {
						.ColumnIndex = dt.Columns(field.Name).ColumnIndex,
						.Buffer = Me.ColumnBuffers(field.Name)
					}).ToList
		End If

		For Each column In Me.ColumnMap
			Dim FieldValue = row(column.ColumnIndex)
			' DBNull becomes Nothing so it fits a nullable list.
			If FieldValue Is DBNull.Value Then FieldValue = Nothing

			' Converto las fecha con zona horaria en UTC
			If TypeOf FieldValue Is DateTimeOffset Then
				FieldValue = CType(FieldValue, DateTimeOffset).UtcDateTime
			End If
			' The non-generic IList.Add throws ArgumentException if the value's type does not
			' match the list's element type.
			column.Buffer.Add(FieldValue)
		Next

		Me.ProcessedRowCount += 1

		If ProcessedRowCount >= ROW_GROUP_SIZE Then FlushRowGroup(engine.Logger)
	End Sub

	Private Sub FlushRowGroup(logger As Logger)
		' Disposing the group writer completes the row group before the next one starts.
		Using GroupWriter = Me.ParquetWriter.CreateRowGroup
			For Each Column As DataField In Me.ParquetSchema.GetDataFields
				Dim ColumnBuffer = Me.ColumnBuffers(Column.Name)
				WriteColumn(GroupWriter, Column, ColumnBuffer)
				' The buffers are cleared so the next group starts empty.
				ColumnBuffer.Clear()
			Next

		End Using
		TotalProcessedRowCount += ProcessedRowCount
		ProcessedRowCount = 0

		logger?.WriteLine(String.Format(Language.Literals.ParameterRowsProcessed, TotalProcessedRowCount.ToString("N0")))
	End Sub

	''' <summary>Writes one buffered column into the row group (WriteAsync of the column's type).</summary>
	Private Shared Sub WriteColumn(writer As ParquetRowGroupWriter, field As DataField, values As IList)
		If TypeOf values Is List(Of String) Then
			writer.WriteAsync(field, DirectCast(values, List(Of String)), Nothing).Wait()
		ElseIf TypeOf values Is List(Of Byte()) Then
			writer.WriteAsync(field, DirectCast(values, List(Of Byte())), Nothing).Wait()
		Else
			' Other types are copied into an array of the element type and wrapped in
			' ReadOnlyMemory(Of T). The generic WriteAsync is then picked by reflection: nullable
			' lists need the overload whose element type is itself generic. For example, List(Of
			' Integer?) gives itemType Integer? and underlying Integer, so that overload is built
			' over Integer. Single throws unless exactly one overload matches.
			Dim itemType = values.GetType.GetGenericArguments.Single
			Dim data = Array.CreateInstance(itemType, values.Count)
			values.CopyTo(data, 0)
			Dim memory = Activator.CreateInstance(GetType(ReadOnlyMemory(Of )).MakeGenericType(itemType), data)
			Dim underlying = Nullable.GetUnderlyingType(itemType)
			Dim method = GetType(ParquetRowGroupWriter).GetMethods.Single(
				Function(m) m.Name = "WriteAsync" AndAlso m.IsGenericMethodDefinition AndAlso
							(underlying IsNot Nothing) = m.GetParameters(1).ParameterType.GetGenericArguments(0).IsGenericType)
			DirectCast(method.MakeGenericMethod(If(underlying, itemType)).Invoke(writer, {field, memory, Nothing, Nothing, Nothing}), Task).Wait()
		End If
	End Sub

	Private disposedValue As Boolean

	''' <summary>
	''' Pairs a source column index with the buffer of the Parquet field it feeds.
	''' </summary>
	Private Class ColumnMapItem
		Public Property ColumnIndex As Integer
		Public Buffer As IList
	End Class

	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not disposedValue Then
			' The writer is disposed before the stream it writes to, so anything it emits on
			' disposal still reaches an open stream.
			ParquetWriter.DisposeAsync().AsTask.Wait()
			FileStream.Dispose()
			disposedValue = True
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		' No cambie este código. Coloque el código de limpieza en el método "Dispose(disposing As Boolean)".
		Dispose(disposing:=True)
		GC.SuppressFinalize(Me)
	End Sub
End Class
