' Extension methods on any object for null defaults, JSON serialization, DataTable building,
' string rendering and property copying. JsonSerializeOf reaches JsonSerialize by reflection.
' JsonSerialize first turns DataRow, DataTable and DataSet into dictionary shapes and calls itself
' again, and every result passes through SimplifyJsonDates. The typed ToDataTable builds its
' schema from T, fills it through LoadData by matching column names to property names, then sets
' column lengths. MarkdownTable and JsonClone are built on top of ToDataTable and JsonSerialize.
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Reflection
Imports System.Text.Json
Imports Sydadex.Sql
Imports System.Net.Mail
Imports System.Net.Http
Imports System.IO
Imports System.Web

Public Module ExtensionesDeObject_Common

    <Extension()>
    Public Function OrDefault(Of T)(ByVal value As Object, ByVal [Default] As T) As T
        If value Is Nothing Then Return [Default]
        ' Only Nothing falls back to the default. Any other value goes through CType, so a value
        ' that cannot convert to T throws instead of returning the default.
        Return CType(value, T)
    End Function

    <Extension()>
    Public Function IsNull(ByVal obj As Object) As Boolean
        Return obj Is Nothing
    End Function

    <Extension()>
    Public Function Assembly(ByVal obj As Object) As System.Reflection.Assembly
        ' The assembly comes from the runtime type, not the declared type, so a derived instance
        ' reports the assembly of the derived class.
        If obj IsNot Nothing Then Return System.Reflection.Assembly.GetAssembly(obj.GetType) Else Return Nothing
    End Function

    <Extension()>
    Public Function Repeat(Of T)(ByVal obj As T, ByVal times As Integer) As IEnumerable(Of T)
        ' Every element is the same obj, so a reference-type obj appears as one shared instance. A
        ' negative times makes Enumerable.Repeat throw.
        Return Enumerable.Repeat(Of T)(obj, times)
    End Function


    <Runtime.CompilerServices.Extension()>
    Public Function GetOnce(Of T)(ByVal instance As T, ByVal action As Func(Of Object), <CallerMemberName> Optional ByVal name As String = Nothing) As Object
        ' CallerMemberName fills name with the calling property or method, so each caller gets its
        ' own key with this instance. An explicit name overrides that key.
        Return InstanceMemorizer(Of T).GetOnce(instance, action, name)
    End Function

    <Extension()>
    Public Function JsonSerializeOf(ByVal type As Type, ByVal obj As Object) As String
        ' Lets a caller holding only a Type choose T at run time, so options and contract follow
        ' that type rather than Object. The method is looked up by name alone, so adding another
        ' JsonSerialize overload would make GetMethod ambiguous.
        Return CStr(GetType(ExtensionesDeObject_Common).GetMethod("JsonSerialize").MakeGenericMethod(type).InvokeStaticFunction(Of Object)(obj))
    End Function

    <Extension()>
    Public Function JsonSerialize(Of T)(ByVal obj As T) As String

        ' Data objects are turned into dictionaries or lists of them and serialized again, so they
        ' never reach the serializer with their own shape.
        If TypeOf (obj) Is DataRow Then Return obj.Cast(Of DataRow).ToDictionary.JsonSerialize
        If TypeOf (obj) Is DataTable Then Return obj.Cast(Of DataTable).ToDictionaryList.JsonSerialize
        If TypeOf (obj) Is DataSet Then Return obj.Cast(Of DataSet).ToDictionaryOfDictionaryList.JsonSerialize

        ' Options are chosen from the static type T, not the runtime type of obj.
        Dim ops = GetType(T).JsonSerializerOptions
        Dim _ret = JsonSerializer.Serialize(Of T)(obj, ops)
        Return _ret.SimplifyJsonDates

    End Function

    <Extension()>
    Public Sub JsonSerializeToFile(Of T)(ByVal obj As T, ByVal file As FileInfo)
        file.DeleteIfExists(Nothing)

        Using stream As New FileStream(file.FullName, FileMode.Create)
            ' Unlike JsonSerialize, this writes Device.JsonSerializerOptions output and does not
            ' convert DataRow, DataTable or DataSet first.
            JsonSerializer.Serialize(Of T)(stream, obj, Device.JsonSerializerOptions)
        End Using

        ' If re-reading or rewriting fails, the exception is swallowed and the raw serializer
        ' output stays on disk.
        Try
            Dim textoDepurado = file.ReadAllText.SimplifyJsonDates
            file.WriteText(textoDepurado)
        Catch ex As Exception

        End Try
        ' Refreshes the FileInfo so Exists and Length describe the file just written.
        file.Refresh()
    End Sub

    <Extension()>
    Public Function SetIfNull(Of T)(ByRef obj As T) As T
        ' The caller's variable is assigned by reference. The new value comes from
        ' InvokeConstructor on T.
        Return obj.SetIfNull(Function() CType(GetType(T).InvokeConstructor, T))
    End Function

    <Extension()>
    Public Function SetIfNull(Of T)(ByRef obj As T, ByVal f As Func(Of T)) As T
        ' f runs only when obj is Nothing. For a non-nullable value type that never happens, so f
        ' is never called.
        If obj Is Nothing Then obj = f.Invoke
        Return obj
    End Function

    <Extension()>
    Public Function ToHttpContent(Of T)(ByVal obj As T) As HttpContent
        ' HttpContent passes through unchanged. A String is wrapped without a media type, and
        ' anything else is sent as JSON with MimeType.Json.
        If TypeOf (obj) Is HttpContent Then
            Return obj.Cast(Of HttpContent)
        ElseIf TypeOf (obj) Is String Then
            Return obj.ToString.ToStringContent
        Else
            Return obj.JsonSerialize.ToStringContent(MimeType.Json)
        End If
    End Function

    <Extension()>
    Public Function ToDataTable(Of T)(ByVal items As IEnumerable(Of T), ByVal tableName As String) As DataTable
        Dim dt = items.ToDataTable
        dt.TableName = tableName
        Return dt
    End Function

    <Extension>
    Public Function MarkdownTable(ByVal items As IEnumerable(Of String), Optional ByVal title As String = "Name") As String
        ' Builds one string column named title with one row per item, duplicates included.
        Dim dt As New DataTable
        dt.Columns.Add(title, GetType(String))
        For Each item In items
            dt.Rows.Add(item)
        Next
        Return dt.MarkdownTable
    End Function

    <Extension>
    Public Function MarkdownTable(Of T)(ByVal items As IEnumerable(Of T), Optional ByVal columns As IEnumerable(Of String) = Nothing) As String
        Return items.ToDataTable(columns).MarkdownTable
    End Function

    <Extension()>
    Public Function ToDataTable(Of T)(ByVal items As IEnumerable(Of T), Optional ByVal columns As IEnumerable(Of String) = Nothing) As DataTable
        ' Columns come from the declared type T, but LoadData looks up properties on each item's
        ' runtime type. Extra members of a subtype therefore never become columns.
        Dim dt = GetType(T).ToDataTable(columns)
        dt.LoadData(items)
        dt.SetAutomaticMaxLength()
        Return dt
    End Function

    <Extension()>
    Public Sub LoadData(Of T)(ByVal dt As DataTable, ByVal items As IEnumerable(Of T))
        For Each item In items
            Dim row As DataRow = dt.NewRow
            For Each col In dt.DataColumns
                ' A column with no matching property on the item is skipped and keeps the new
                ' row's default.
                Dim propInfo = item.GetType().GetPropertyByName(col.ColumnName)
                If propInfo Is Nothing Then Continue For
                Dim value As Object = propInfo.Get(item)
                ' A Trim property needs a MaxLength. The string is cut to that length before the
                ' whitespace is trimmed, so whitespace inside the first MaxLength characters uses
                ' up part of the limit.
                If propInfo.HasAttribute(Of TrimAttribute)() AndAlso TypeOf value Is String Then
                    Dim maxLength As Integer = propInfo.MaxLength.Value
                    value = CStr(value).Left(maxLength).TrimAllWhitespace
                End If
                row.SetValue(propInfo.Name, value)
            Next
            ' Rows are added one at a time. When a later row fails, the earlier ones stay in the
            ' table and the error is rethrown with the table name.
            Try
                dt.Rows.Add(row)
            Catch ex As Exception
                Throw New SydadexException(String.Format(Language.Literals.UnexpectedProblemLoadingParameter, dt.TableName), ex, False)
            End Try
        Next item
    End Sub

    <Extension()>
    Public Function ToDataTable(ByVal items As List(Of Dictionary(Of String, Object)), Optional ByVal tableIdentifier As IIdentifier = Nothing) As DataTable
        Dim dt As New DataTable
        ' The columns are the union of keys across all dictionaries, in first-seen order.
        Dim columns = items.SelectMany(Function(dic) dic.Keys).Distinct.ToList
        For Each column In columns
            Dim values = items.Where(Function(d) d.ContainsKey(column)).Select(Function(d) d(column)).SkipNulls.ToList
            ' The column type is the type of the first non-null value for that key, or String when
            ' every value is null. For example, {a:Nothing}, {a:5, b:Nothing} gives a as Integer
            ' and b as String.
            Dim columnTargetType As Type = values.FirstOrDefault?.GetType
            If columnTargetType Is Nothing Then columnTargetType = GetType(String)
            dt.Columns.Add(column, columnTargetType)
        Next
        For Each item In items
            Dim rw As DataRow = dt.NewRow
            For Each key In item.Keys
                If Not dt.ContainsColumn(key) Then Continue For
                Dim value = item(key)
                rw.SetValue(key, value)
            Next
            dt.Rows.Add(rw)
        Next
        ' Column lengths are set only after all rows are loaded. The table is renamed only when an
        ' identifier is given.
        dt.SetAutomaticMaxLength
        If tableIdentifier IsNot Nothing Then dt.RenameTable(tableIdentifier)
        Return dt
    End Function

    <Extension()>
    Public Function ColumnizableProperties(Of T)(ByVal obj As T) As IEnumerable(Of System.Reflection.PropertyInfo)

        Dim _type As Type
        ' Passing a Type describes that type rather than System.Type itself. A Nothing instance
        ' reaches obj.GetType and throws.
        If TypeOf (obj) Is Type Then
            _type = obj.Cast(Of Type)
        Else
            _type = obj.GetType
        End If

        Return _type.GetAllProperties.Where(Function(p) p.IsColumnizable)

    End Function

    <Extension()>
    Public Function ToNeutralString(Of T)(ByVal value As T) As String
        Return NeutralForm.ToNeutralForm(value)
    End Function


    <Extension()>
    Public Function ToLocalString(Of T)(ByVal value As T, Optional ByVal format As String = Nothing) As String
        ' Called on the format string, which may be Nothing, so ApplyFormatTo decides what no
        ' format means.
        Return format.ApplyFormatTo(value)
    End Function

    <Extension()>
    Public Function ManyToString(Of T)(ByVal items As IEnumerable(Of T)) As IEnumerable(Of String)
        ' The sequence is lazy, so a Nothing item throws only when it is enumerated.
        Return items.Select(Function(item) item.ToString)
    End Function

    <Extension>
    Public Function NiceToString(Of T)(ByVal item As T) As String

        ' Mail sequences are checked before general enumerables so they join on one line with ";".
        ' Other sequences are rendered item by item, recursively, one per line. A Nothing item
        ' skips every TypeOf test and throws at item.GetType.
        If TypeOf (item) Is IEnumerable(Of MailAddress) Then
            Dim _mails = item.Cast(Of IEnumerable(Of MailAddress))
            Return _mails.Select(Function(m) m.ToString).Join(";")
        ElseIf item.GetType.IsEnumerableType Then
            Return CType(item, IEnumerable).Cast(Of Object).Select(Function(i) NiceToString(i)).JoinLines

        ElseIf TypeOf (item) Is FileSystemInfo Then
            Return item.Cast(Of FileSystemInfo).FullName
        ElseIf TypeOf (item) Is Uri Then
            Return item.Cast(Of Uri).ToString
        ElseIf TypeOf (item) Is System.Type Then
            Return item.Cast(Of System.Type).FullName
        ElseIf TypeOf (item) Is IDataSource Then
            Return item.Cast(Of IDataSource).DatabaseName
        End If

        Return item.ToString

    End Function

    <Extension>
    Public Function OnlyIfIsNotNull(Of T1, T2)(ByVal value As T1, ByVal func As Func(Of T2)) As T2
        ' func is evaluated only for a non-null value. The default of T2 is returned otherwise,
        ' and for a value-type T1 func always runs.
        If value Is Nothing Then Return Nothing
        Return func.Invoke
    End Function

    <Extension()>
    Public Sub CopyPropertiesInto(Of T As Class)(ByVal source As T, ByVal target As T)
        ' Only settable instance properties of the declared type T are copied. Reference values
        ' are shared, not duplicated.
        GetType(T).GetAllProperties _
            .Where(Function(p) p.MaybeSerializable AndAlso p.GetSetMethod IsNot Nothing AndAlso Not p.IsStatic) _
            .ForEach(Sub(ByVal prop) prop.SetValue(target, prop.GetValue(source)))
    End Sub

    <Extension()>
    Public Function DateIso8601(Of T)(ByVal value As T) As String
        ' Any type other than DateTime or DateTimeOffset yields Nothing.
        If TypeOf (value) Is DateTime Then
            Return value.Cast(Of DateTime).Iso8601
        ElseIf TypeOf (value) Is DateTimeOffset Then
            Return value.[TryCast](Of DateTimeOffset).Iso8601
        Else
            Return Nothing
        End If
    End Function

    <Extension()>
    Public Function JsonClone(Of T)(ByVal obj As T) As T
        ' A round trip through JsonSerialize, so only what survives serialization with those
        ' options and SimplifyJsonDates is cloned.
        Dim _str = obj.JsonSerialize
        Return _str.JsonDeserialize(Of T)
    End Function

End Module
