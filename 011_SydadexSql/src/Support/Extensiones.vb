Imports System.Reflection
Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeEnumerable

#Region "Nulos y vacíos"

    ''' <summary>The text, or an empty one for Nothing (here beside the sequence form, so an unqualified call finds both).</summary>
    <Extension> Public Function EmptyIfNull(s As String) As String
        Return If(s, String.Empty)
    End Function

    ''' <summary>The sequence, or an empty one for Nothing.</summary>
    <Extension> Public Function EmptyIfNull(Of T)(items As IEnumerable(Of T)) As IEnumerable(Of T)
        Return If(items, Enumerable.Empty(Of T))
    End Function

    <Extension> Public Function EmptyIfNull(items As IEnumerable) As IEnumerable
        Return If(items, Array.Empty(Of Object))
    End Function

    ''' <summary>Nothing for an empty sequence, the sequence otherwise.</summary>
    <Extension> Public Function NullIfEmpty(Of T)(items As IEnumerable(Of T)) As IEnumerable(Of T)
        If items Is Nothing OrElse Not items.Any Then Return Nothing
        Return items
    End Function

    <Extension> Public Function IsNullOrEmpty(Of T)(items As IEnumerable(Of T)) As Boolean
        Return items Is Nothing OrElse Not items.Any
    End Function

    <Extension> Public Function IsEmpty(Of T)(items As IEnumerable(Of T)) As Boolean
        Return items Is Nothing OrElse Not items.Any
    End Function

    <Extension> Public Function IsEmpty(Of T)(queue As Queue(Of T)) As Boolean
        Return queue Is Nothing OrElse queue.Count = 0
    End Function

    <Extension> Public Function IsNotEmpty(Of T)(items As IEnumerable(Of T)) As Boolean
        Return items IsNot Nothing AndAlso items.Any
    End Function

    <Extension> Public Function SkipNulls(Of T)(items As IEnumerable(Of T)) As IEnumerable(Of T)
        Return items.EmptyIfNull.Where(Function(i) i IsNot Nothing)
    End Function

    <Extension> Public Function SkipNulls(items As IEnumerable) As IEnumerable(Of Object)
        Return items.EmptyIfNull.Cast(Of Object).Where(Function(i) i IsNot Nothing)
    End Function

    <Extension> Public Function SkipDbNulls(Of T)(items As IEnumerable(Of T)) As IEnumerable(Of T)
        Return items.EmptyIfNull.Where(Function(i) i IsNot Nothing AndAlso Not TypeOf i Is DBNull)
    End Function

    <Extension> Public Function SkipEmpties(items As IEnumerable(Of String)) As IEnumerable(Of String)
        Return items.EmptyIfNull.Where(Function(s) Not String.IsNullOrEmpty(s))
    End Function

    <Extension> Public Function FirstNotNull(Of T)(items As IEnumerable) As T
        Return items.EmptyIfNull.Cast(Of Object).Where(Function(i) i IsNot Nothing).Cast(Of T).FirstOrDefault
    End Function

    <Extension> Public Function ToLista(items As IEnumerable) As List(Of Object)
        Return items.EmptyIfNull.Cast(Of Object).ToList
    End Function

#End Region

#Region "Unión de textos"

    <Extension> Public Function Join(Of T)(items As IEnumerable(Of T), separator As String) As String
        Return String.Join(separator, items.EmptyIfNull)
    End Function

    <Extension> Public Function JoinComma(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join(", ", items.EmptyIfNull)
    End Function

    <Extension> Public Function JoinCommaLines(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join("," & vbCrLf, items.EmptyIfNull)
    End Function

    <Extension> Public Function JoinAND(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join(" AND ", items.EmptyIfNull)
    End Function

    <Extension> Public Function JoinLines(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join(vbCrLf, items.EmptyIfNull)
    End Function

    ''' <summary>The items with an empty line between them.</summary>
    <Extension> Public Function JoinSpacedLines(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join(vbCrLf & vbCrLf, items.EmptyIfNull)
    End Function

    <Extension> Public Function JoinSpace(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join(" ", items.EmptyIfNull)
    End Function

    <Extension> Public Function AllOneLine(items As IEnumerable(Of String)) As Boolean
        Return items.EmptyIfNull.All(Function(s) Not s.HasMultipleLines)
    End Function

    <Extension> Public Function TrimAllWhitespace(items As IEnumerable(Of String)) As List(Of String)
        Return items.EmptyIfNull.Select(Function(s) s.TrimAllWhitespace).ToList
    End Function

    <Extension> Public Function ToUpper(items As IEnumerable(Of String)) As IEnumerable(Of String)
        Return items.EmptyIfNull.Select(Function(s) s?.ToUpper)
    End Function

    ''' <summary>Sorted by their text (ordinal, ignoring case).</summary>
    <Extension> Public Function Ordered(items As IEnumerable(Of String)) As List(Of String)
        Return items.EmptyIfNull.OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase).ToList
    End Function

    <Extension> Public Function ToStringList(items As IEnumerable(Of String)) As StringList
        Return New StringList(items.EmptyIfNull)
    End Function

#End Region

#Region "Elementos"

    <Extension> Public Function AllButLast(Of T)(items As IEnumerable(Of T)) As List(Of T)
        Dim l = items.EmptyIfNull.ToList
        If l.Count > 0 Then l.RemoveAt(l.Count - 1)
        Return l
    End Function

    ''' <summary>The last but one item; Nothing when there are less than two.</summary>
    <Extension> Public Function Penultimo(Of T)(items As IEnumerable(Of T)) As T
        Dim l = items.EmptyIfNull.ToList
        If l.Count < 2 Then Return Nothing
        Return l(l.Count - 2)
    End Function

    <Extension> Public Function ContainsAll(Of T)(items As IEnumerable(Of T), others As IEnumerable(Of T)) As Boolean
        Dim l = items.EmptyIfNull.ToList
        Return others.EmptyIfNull.All(Function(o) l.Contains(o))
    End Function

    <Extension> Public Function SingleOrDefaultOfType(Of T)(items As IEnumerable) As T
        Return items.EmptyIfNull.OfType(Of T).SingleOrDefault
    End Function

    <Extension> Public Sub AddIfMissing(Of T)(list As List(Of T), item As T)
        If Not list.Contains(item) Then list.Add(item)
    End Sub

    <Extension> Public Sub AddRange(Of T)(hash As HashSet(Of T), items As IEnumerable(Of T))
        For Each i In items
            hash.Add(i)
        Next
    End Sub

    <Extension> Public Function UnionMany(Of T)(items As IEnumerable(Of IEnumerable(Of T))) As IEnumerable(Of T)
        Return items.EmptyIfNull.SelectMany(Function(i) i.EmptyIfNull)
    End Function

    ''' <summary>count consecutive integers from start (0 by default): (3).Range(1) gives 1, 2, 3.</summary>
    <Extension> Public Function Range(count As Integer, Optional start As Integer = 0) As IEnumerable(Of Integer)
        Return Enumerable.Range(start, count)
    End Function

#End Region

#Region "Valores"

    <Extension> Public Function SumValues(items As IEnumerable(Of Object)) As Object
        Dim result As Object = DBNull.Value
        For Each v In items.SkipDbNulls
            result = If(result Is DBNull.Value, v, Maths.Addition(result, v))
        Next
        Return result
    End Function

    <Extension> Public Function MinValue(items As IEnumerable(Of Object)) As Object
        Dim result As Object = DBNull.Value
        For Each v In items.SkipDbNulls
            result = If(result Is DBNull.Value, v, Maths.Min(result, v))
        Next
        Return result
    End Function

    <Extension> Public Function MaxValue(items As IEnumerable(Of Object)) As Object
        Dim result As Object = DBNull.Value
        For Each v In items.SkipDbNulls
            result = If(result Is DBNull.Value, v, Maths.Max(result, v))
        Next
        Return result
    End Function

#End Region

End Module

Public Module ExtensionesDePropertyInfo

    ''' <summary>Written to and read from SDL: a public read/write property without index, not marked NoSerialize.</summary>
    <Extension> Public Function IsSerializable(p As PropertyInfo) As Boolean
        Return p.CanRead AndAlso p.CanWrite AndAlso p.GetGetMethod IsNot Nothing AndAlso
               p.GetIndexParameters.Length = 0 AndAlso Not p.HasAttribute(Of NoSerialize)
    End Function

    ''' <summary>The place given by SerializationOrder; the properties without it go after, in their order.</summary>
    <Extension> Public Function SerializationOrder(p As PropertyInfo) As Integer
        Dim att = p.GetAttribute(Of SerializationOrderAttribute)
        Return If(att Is Nothing, Integer.MaxValue, att.Order)
    End Function

    ''' <summary>Named so, ignoring case and brackets, or by one of its obsolete names.</summary>
    <Extension> Public Function IsNamed(p As PropertyInfo, name As String) As Boolean
        If p.Name.EsEquivalente(name) Then Return True
        Return p.GetCustomAttributes(Of ObsoleteNameAttribute).Any(Function(a) a.Name.EsEquivalente(name))
    End Function

    <Extension> Public Function IsNull(p As PropertyInfo, instance As Object) As Boolean
        Return p.GetValue(instance) Is Nothing
    End Function

    <Extension> Public Sub [Set](p As PropertyInfo, instance As Object, value As Object)
        p.SetValue(instance, value)
    End Sub

    ''' <summary>The value a property has before anything is set: its DefaultValue, that of a new instance, or its type's.</summary>
    <Extension> Public Function DefaultValueOf(p As PropertyInfo, defaultInstance As Object) As Object
        Dim att = p.GetAttribute(Of ComponentModel.DefaultValueAttribute)
        If att IsNot Nothing Then Return att.Value
        If defaultInstance IsNot Nothing Then Return p.GetValue(defaultInstance)
        Return p.PropertyType.DefaultValue
    End Function

    ''' <summary>The value as it is written: a SerializeAsString property's value as its text (a file or folder as its full path).</summary>
    <Extension> Public Function ConvertValueForSerializeAsString(p As PropertyInfo, value As Object) As Object
        If value Is Nothing OrElse Not p.HasAttribute(Of SerializeAsString) Then Return value
        If TypeOf value Is IO.FileSystemInfo Then Return DirectCast(value, IO.FileSystemInfo).FullName
        Return value.ToString
    End Function

    ''' <summary>An encrypted property's text goes as ENCRYPTED TEXT (Data=...).</summary>
    <Extension> Public Function ConvertValueForSerializeEncrypted(p As PropertyInfo, value As Object) As Object
        If value IsNot Nothing AndAlso p.HasAttribute(Of SerializeEncryptedAttrribute) AndAlso TypeOf value Is String Then
            Return New EncryptedText With {.Text = CStr(value)}
        End If
        Return value
    End Function

    ''' <summary>
    ''' Sets a value read from a script: converted to the property's type (an ENCRYPTED TEXT is
    ''' decrypted), set through the instance's own property when the one given has no setter, and
    ''' added item by item to a collection that can only be read.
    ''' </summary>
    <Extension> Friend Sub SetSmart(p As PropertyInfo, instance As Object, value As Object, config As Config)
        If TypeOf value Is EncryptedText AndAlso Not p.PropertyType.IsAssignableFrom(GetType(EncryptedText)) Then value = DirectCast(value, EncryptedText).Text
        Dim converted = p.PropertyType.CreateFrom(value, config?.BaseDirectory)
        If p.CanWrite Then
            p.SetValue(instance, converted)
            Return
        End If
        Dim own = instance.GetType.GetProperty(p.Name)
        If own IsNot Nothing AndAlso own.CanWrite Then
            own.SetValue(instance, own.PropertyType.CreateFrom(converted, config?.BaseDirectory))
            Return
        End If
        Dim list = TryCast(p.GetValue(instance), IList)
        If list IsNot Nothing AndAlso TypeOf converted Is IEnumerable Then
            list.Clear()
            For Each item In CType(converted, IEnumerable)
                list.Add(item)
            Next
            Return
        End If
        Throw New CronoException($"No se puede asignar la propiedad {p.Name} de {instance.GetType}.")
    End Sub

End Module

Partial Public Module ExtensionesDeDataTable

    <Extension> Public Function DataRows(dt As DataTable) As IEnumerable(Of DataRow)
        Return dt.Rows.Cast(Of DataRow)
    End Function

    <Extension> Public Function DataColumns(dt As DataTable) As IEnumerable(Of DataColumn)
        Return dt.Columns.Cast(Of DataColumn)
    End Function

    <Extension> Public Function AddColumn(Of T)(dt As DataTable, name As String) As DataColumn
        Dim type = If(GetType(T).IsNullableType, GetType(T).NullableUnderlyingType, GetType(T))
        Return dt.Columns.Add(name, type)
    End Function

    ''' <summary>The first column of the first row; Nothing for a table without rows or columns.</summary>
    <Extension> Public Function FirstCellOrDefault(dt As DataTable) As Object
        If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse dt.Columns.Count = 0 Then Return Nothing
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>Marks the table (an entry in its ExtendedProperties).</summary>
    <Extension> Public Sub SetExtendedMark(dt As DataTable, mark As String)
        dt.ExtendedProperties(mark) = True
    End Sub

    <Extension> Public Function HasExtendedMark(dt As DataTable, mark As String) As Boolean
        Return dt.ExtendedProperties.ContainsKey(mark)
    End Function

    ''' <summary>The rows as text: one line a row, the cells separated by tabs; the column names first unless withoutHeader.</summary>
    <Extension> Public Function GetDataAsString(dt As DataTable, withoutHeader As Boolean) As String
        Dim lines As New List(Of String)
        If Not withoutHeader Then lines.Add(dt.DataColumns.Select(Function(c) c.ColumnName).Join(vbTab))
        For Each row In dt.DataRows.SkipDeleted
            lines.Add(row.ItemArray.Select(Function(v) If(v Is DBNull.Value, "", Language.ToNeutralForm(v))).Join(vbTab))
        Next
        Return lines.JoinLines
    End Function

    <Extension> Public Function SkipDeleted(rows As IEnumerable(Of DataRow)) As IEnumerable(Of DataRow)
        Return rows.EmptyIfNull.Where(Function(r) r.RowState <> DataRowState.Deleted AndAlso r.RowState <> DataRowState.Detached)
    End Function

End Module

Partial Public Module ExtensionesDeDate

    ''' <summary>ISO 8601: 2024-01-31T13:45:00 (fractions of a second only when there are some; the offset of a local or UTC date).</summary>
    <Extension> Public Function Iso8601(d As Date) As String
        Dim text = d.ToString(If(d.Millisecond = 0 AndAlso d.Ticks Mod TimeSpan.TicksPerSecond = 0, "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.FFFFFFF"), Globalization.CultureInfo.InvariantCulture)
        If d.Kind = DateTimeKind.Utc Then text &= "Z"
        Return text
    End Function

    <Extension> Public Function Iso8601(d As DateTimeOffset) As String
        Return d.ToString(If(d.Ticks Mod TimeSpan.TicksPerSecond = 0, "yyyy-MM-ddTHH:mm:sszzz", "yyyy-MM-ddTHH:mm:ss.FFFFFFFzzz"), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The form SQL Server reads in any language: 2024-01-31T13:45:00.123.</summary>
    <Extension> Public Function IsoFormat(d As Date) As String
        Return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The date as a SQL literal of the dialect.</summary>
    <Extension> Public Function ToSQL(d As Date, dialect As SqlDialect) As String
        Return New DateValue(d).CodeSql(dialect)
    End Function

    <Extension> Public Function IsLocalTime(d As Date) As Boolean
        Return d.Kind = DateTimeKind.Local
    End Function

    ''' <summary>The date with at most millisecond precision (what SQL Server datetime keeps).</summary>
    <Extension> Public Function TruncateMicroseconds(d As Date) As Date
        Return New Date(d.Ticks - d.Ticks Mod TimeSpan.TicksPerMillisecond, d.Kind)
    End Function

    <Extension> Public Function TruncateMicroseconds(d As DateTimeOffset) As DateTimeOffset
        Return New DateTimeOffset(d.Ticks - d.Ticks Mod TimeSpan.TicksPerMillisecond, d.Offset)
    End Function

    ''' <summary>The date and time without offset.</summary>
    <Extension> Public Function TrimOffset(d As DateTimeOffset) As Date
        Return d.DateTime
    End Function

    <Extension> Public Function TrimOffset(d As Date) As Date
        Return Date.SpecifyKind(d, DateTimeKind.Unspecified)
    End Function

    <Extension> Public Function SecondsElapsed(start As Date, Optional decimals As Integer = 0) As Double
        Return Math.Round((Date.Now - start).TotalSeconds, decimals)
    End Function

    <Extension> Public Function MilisecondsElapsed(start As Date) As Long
        Return CLng((Date.Now - start).TotalMilliseconds)
    End Function

    <Extension> Public Function Round(value As Double, decimals As Integer) As Double
        Return Math.Round(value, decimals)
    End Function

End Module

Public Module ExtensionesDeException

    ''' <summary>The stack traces of the exception and of its inner ones.</summary>
    <Extension> Public Function FullStackTrace(ex As Exception) As String
        Dim parts As New List(Of String)
        Do While ex IsNot Nothing
            parts.Add($"{ex.GetType}: {ex.Message}{vbCrLf}{ex.StackTrace}")
            ex = ex.InnerException
        Loop
        Return parts.JoinLines
    End Function

    ''' <summary>The exception that tells what happened: reflection and aggregate wrappers removed.</summary>
    <Extension> Public Function RelevantException(ex As Exception) As Exception
        Do While (TypeOf ex Is TargetInvocationException OrElse TypeOf ex Is TypeInitializationException OrElse
                  (TypeOf ex Is AggregateException AndAlso CType(ex, AggregateException).InnerExceptions.Count = 1)) AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        Loop
        Return ex
    End Function

End Module

Public Module ExtensionesDeBytes

    ''' <summary>The text the bytes hold, in the encoding their BOM says (UTF-8 without one).</summary>
    <Extension> Public Function GetString(bytes As Byte()) As String
        Return bytes.DetectEncoding.GetString(bytes, BomLength(bytes), bytes.Length - BomLength(bytes))
    End Function

    Private Function BomLength(bytes As Byte()) As Integer
        If bytes.Length >= 3 AndAlso bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF Then Return 3
        If bytes.Length >= 2 AndAlso ((bytes(0) = &HFF AndAlso bytes(1) = &HFE) OrElse (bytes(0) = &HFE AndAlso bytes(1) = &HFF)) Then Return 2
        Return 0
    End Function

    <Extension> Public Function HaveBom(bytes As Byte()) As Boolean
        Return BomLength(bytes) > 0
    End Function

    <Extension> Public Function DetectEncoding(bytes As Byte()) As Text.Encoding
        If bytes.Length >= 2 AndAlso bytes(0) = &HFF AndAlso bytes(1) = &HFE Then Return Text.Encoding.Unicode
        If bytes.Length >= 2 AndAlso bytes(0) = &HFE AndAlso bytes(1) = &HFF Then Return Text.Encoding.BigEndianUnicode
        Return New Text.UTF8Encoding(False)
    End Function

End Module

Public Module ExtensionesDeStringBuilder

    ''' <summary>Appends "(", the text indented one tab, and ")" on lines of their own.</summary>
    <Extension> Public Sub AppendTabulatedLinesInParentheses(sb As Text.StringBuilder, text As String)
        sb.Append("(" & vbCrLf)
        sb.Append(text.Tabulado & vbCrLf)
        sb.Append(")")
    End Sub

End Module
