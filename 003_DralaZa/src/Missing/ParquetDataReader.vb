' Exposes a Parquet file as a forward-only IDataReader that holds one row group in memory at a
' time. The constructor gets a seekable stream and reads the schema's data fields and the
' row-group count once. It keeps the stream open for the life of the reader. Read deserializes
' each row group in turn into a list of name-keyed dictionaries and steps through it. Every getter
' goes through GetValue on the current row, which turns missing and null values into DBNull, and
' Close disposes the stream.
Imports Parquet
Imports Parquet.Schema
Imports Parquet.Serialization
Imports ValmeZo

''' <summary>
''' Forward-only reader over the rows of a Parquet file (flat columns), one row group in memory at
''' a time.
''' </summary>
Public Class ParquetDataReader
    Implements IDataReader

    ''' <summary>
    ''' Shared by the constructor and every Read. It is rewound to 0 before each row group is
    ''' deserialized, so it has to be seekable and stay open until Close.
    ''' </summary>
    Private ReadOnly Stream As IO.Stream
    ''' <summary>
    ''' Data fields of the schema in file order. An ordinal is an index into this list, and the row
    ''' dictionaries are looked up by the field's Name.
    ''' </summary>
    Private ReadOnly Fields As List(Of DataField)
    Private ReadOnly RowGroupCount As Integer
    ''' <summary>
    ''' Starts at -1 before the first Read, so the first load moves it to row group 0.
    ''' </summary>
    Private RowGroupIndex As Integer = -1
    ''' <summary>
    ''' Rows of the loaded row group. Stays Nothing until the first Read, which forces the first
    ''' load.
    ''' </summary>
    Private Rows As IList
    Private RowIndex As Integer
    ''' <summary>
    ''' Row returned by the last successful Read. It is Nothing before the first Read and after the
    ''' end, and then GetValue gives DBNull for every field.
    ''' </summary>
    Private Current As IDictionary(Of String, Object)
    Private _IsClosed As Boolean

    Public Sub New(location As FileLocation)
        Dim source = location.ReadStream()
        ' A non-seekable source is copied whole into memory and disposed, since Read needs to set
        ' Position back to 0 for every row group.
        If source.CanSeek Then
            Stream = source
        Else
            Stream = New IO.MemoryStream
            source.CopyTo(Stream)
            source.Dispose()
            Stream.Position = 0
        End If
        ' The reader is opened only for the schema and the row-group count. The True argument
        ' leaves the stream open when the reader is disposed below, so Read can use the stream
        ' again.
        Dim reader = ParquetReader.CreateAsync(Stream, Nothing, True).GetAwaiter.GetResult
        Try
            Fields = reader.Schema.GetDataFields.ToList
            RowGroupCount = reader.RowGroupCount
        Finally
            reader.DisposeAsync().AsTask.GetAwaiter.GetResult()
        End Try
    End Sub

    ''' <summary>Text comes as ReadOnlyMemory(Of Char) and binary as ReadOnlyMemory(Of Byte): they are String and Byte().</summary>
    Private Shared Function FieldType(field As DataField) As Type
        If field.ClrType Is GetType(ReadOnlyMemory(Of Char)) Then Return GetType(String)
        If field.ClrType Is GetType(ReadOnlyMemory(Of Byte)) Then Return GetType(Byte())
        Return field.ClrType
    End Function

    Public Function Read() As Boolean Implements IDataReader.Read
        ' This loops rather than loading once so that empty row groups are skipped. With groups of
        ' 2, 0 and 3 rows, the third Read loads group 1, finds Count 0 and goes straight on to
        ' group 2.
        Do While Rows Is Nothing OrElse RowIndex >= Rows.Count
            RowGroupIndex += 1
            If RowGroupIndex >= RowGroupCount Then
                ' Past the last group the reader stays at the end. RowGroupIndex only grows, so
                ' later calls also return False.
                Current = Nothing
                Return False
            End If
            Stream.Position = 0
            ' Only the given row group is read. Its Data is taken as a list whose items are the
            ' row dictionaries cast below.
            Rows = CType(CObj(ParquetSerializer.DeserializeUntypedAsync(Stream, Nothing, RowGroupIndex).GetAwaiter.GetResult.Data), IList)
            RowIndex = 0
        Loop
        Current = DirectCast(Rows(RowIndex), IDictionary(Of String, Object))
        RowIndex += 1
        Return True
    End Function

    Public ReadOnly Property FieldCount As Integer Implements IDataRecord.FieldCount
        Get
            Return Fields.Count
        End Get
    End Property

    Public Function GetName(i As Integer) As String Implements IDataRecord.GetName
        Return Fields(i).Name
    End Function

    Public Function GetOrdinal(name As String) As Integer Implements IDataRecord.GetOrdinal
        ' Names are matched without regard to case, and the first matching field wins.
        Dim i = Fields.FindIndex(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        ' An unknown name throws rather than returning -1, and the indexer by name relies on that.
        If i < 0 Then Throw New IndexOutOfRangeException(name)
        Return i
    End Function

    Public Function GetFieldType(i As Integer) As Type Implements IDataRecord.GetFieldType
        Return FieldType(Fields(i))
    End Function

    Public Function GetDataTypeName(i As Integer) As String Implements IDataRecord.GetDataTypeName
        Return GetFieldType(i).Name
    End Function

    Public Function GetValue(i As Integer) As Object Implements IDataRecord.GetValue
        Dim value As Object = Nothing
        ' A missing current row, a column absent from the row and a null value all read as DBNull.
        ' IsDBNull and the typed getters build on this.
        If Current Is Nothing OrElse Not Current.TryGetValue(Fields(i).Name, value) OrElse value Is Nothing Then Return DBNull.Value
        Return value
    End Function

    Public Function GetValues(values() As Object) As Integer Implements IDataRecord.GetValues
        ' Fills only as many slots as both the array and the field list have. An array of 3 for 5
        ' fields gets fields 0 to 2, and 3 is returned.
        Dim n = Math.Min(values.Length, FieldCount)
        For i = 0 To n - 1
            values(i) = GetValue(i)
        Next
        Return n
    End Function

    Public Function IsDBNull(i As Integer) As Boolean Implements IDataRecord.IsDBNull
        Return GetValue(i) Is DBNull.Value
    End Function

    Default Public ReadOnly Property Item(i As Integer) As Object Implements IDataRecord.Item
        Get
            Return GetValue(i)
        End Get
    End Property

    Default Public ReadOnly Property Item(name As String) As Object Implements IDataRecord.Item
        Get
            Return GetValue(GetOrdinal(name))
        End Get
    End Property

    Public Function GetBoolean(i As Integer) As Boolean Implements IDataRecord.GetBoolean
        ' The typed getters convert the value rather than cast it, so an Int32 column can be read
        ' with GetInt64. A DBNull value makes these Convert calls throw, so check IsDBNull first.
        Return Convert.ToBoolean(GetValue(i))
    End Function
    Public Function GetByte(i As Integer) As Byte Implements IDataRecord.GetByte
        Return Convert.ToByte(GetValue(i))
    End Function
    Public Function GetChar(i As Integer) As Char Implements IDataRecord.GetChar
        Return Convert.ToChar(GetValue(i))
    End Function
    Public Function GetDateTime(i As Integer) As Date Implements IDataRecord.GetDateTime
        Return Convert.ToDateTime(GetValue(i))
    End Function
    Public Function GetDecimal(i As Integer) As Decimal Implements IDataRecord.GetDecimal
        Return Convert.ToDecimal(GetValue(i))
    End Function
    Public Function GetDouble(i As Integer) As Double Implements IDataRecord.GetDouble
        Return Convert.ToDouble(GetValue(i))
    End Function
    Public Function GetFloat(i As Integer) As Single Implements IDataRecord.GetFloat
        Return Convert.ToSingle(GetValue(i))
    End Function
    Public Function GetGuid(i As Integer) As Guid Implements IDataRecord.GetGuid
        Dim value = GetValue(i)
        ' A Guid is returned as it is. Any other value is parsed from its text, so a text column
        ' holding a GUID can also be read.
        Return If(TypeOf value Is Guid, DirectCast(value, Guid), Guid.Parse(value.ToString))
    End Function
    Public Function GetInt16(i As Integer) As Short Implements IDataRecord.GetInt16
        Return Convert.ToInt16(GetValue(i))
    End Function
    Public Function GetInt32(i As Integer) As Integer Implements IDataRecord.GetInt32
        Return Convert.ToInt32(GetValue(i))
    End Function
    Public Function GetInt64(i As Integer) As Long Implements IDataRecord.GetInt64
        Return Convert.ToInt64(GetValue(i))
    End Function
    Public Function GetString(i As Integer) As String Implements IDataRecord.GetString
        ' Convert.ToString turns DBNull into an empty string, so a null text field reads as "".
        Return Convert.ToString(GetValue(i))
    End Function

    Public Function GetBytes(i As Integer, fieldOffset As Long, buffer() As Byte, bufferoffset As Integer, length As Integer) As Long Implements IDataRecord.GetBytes
        Dim data = DirectCast(GetValue(i), Byte())
        ' A null buffer asks only for the total length of the value.
        If buffer Is Nothing Then Return data.Length
        ' Copies what fits from fieldOffset on. For example, 10 bytes with offset 4 and length 8
        ' give min(8, 6) = 6 bytes copied and returned.
        Dim n = CInt(Math.Min(length, data.Length - fieldOffset))
        Array.Copy(data, fieldOffset, buffer, bufferoffset, n)
        Return n
    End Function

    Public Function GetChars(i As Integer, fieldoffset As Long, buffer() As Char, bufferoffset As Integer, length As Integer) As Long Implements IDataRecord.GetChars
        ' Works on the text of the value, so a null field gives an empty array and a length of 0.
        Dim data = GetString(i).ToCharArray
        If buffer Is Nothing Then Return data.Length
        Dim n = CInt(Math.Min(length, data.Length - fieldoffset))
        Array.Copy(data, fieldoffset, buffer, bufferoffset, n)
        Return n
    End Function

    Public Function GetData(i As Integer) As IDataReader Implements IDataRecord.GetData
        Throw New NotSupportedException
    End Function

    Public Function GetSchemaTable() As DataTable Implements IDataReader.GetSchemaTable
        Dim dt As New DataTable("SchemaTable")
        dt.Columns.Add("ColumnName", GetType(String))
        dt.Columns.Add("ColumnOrdinal", GetType(Integer))
        dt.Columns.Add("ColumnSize", GetType(Integer))
        dt.Columns.Add("NumericPrecision", GetType(Short))
        dt.Columns.Add("NumericScale", GetType(Short))
        dt.Columns.Add("DataType", GetType(Type))
        dt.Columns.Add("AllowDBNull", GetType(Boolean))
        For i = 0 To Fields.Count - 1
            Dim field = Fields(i)
            Dim dec = TryCast(field, DecimalDataField)
            ' ColumnSize -1 marks the size as unknown. Precision and scale are filled only for
            ' decimal fields and are DBNull otherwise.
            dt.Rows.Add(field.Name, i, -1,
                        If(dec Is Nothing, CObj(DBNull.Value), CShort(dec.Precision)),
                        If(dec Is Nothing, CObj(DBNull.Value), CShort(dec.Scale)),
                        FieldType(field), field.IsNullable)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' The file holds a single result set.
    ''' </summary>
    Public Function NextResult() As Boolean Implements IDataReader.NextResult
        Return False
    End Function

    Public ReadOnly Property Depth As Integer Implements IDataReader.Depth
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property RecordsAffected As Integer Implements IDataReader.RecordsAffected
        Get
            ' Returns -1 because reading changes no rows.
            Return -1
        End Get
    End Property

    Public ReadOnly Property IsClosed As Boolean Implements IDataReader.IsClosed
        Get
            Return _IsClosed
        End Get
    End Property

    Public Sub Close() Implements IDataReader.Close
        ' The flag makes a second Close, or a Dispose after Close, do nothing.
        If Not _IsClosed Then
            Stream.Dispose()
            _IsClosed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

End Class
