Imports System.Reflection
Imports Amazon.Runtime
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' View of one AWS list: one row per item of type T, one column per name in PropertyNames (read
''' from the item's property of that name) and one per extra key-value given to AddRow.
''' </summary>
Public MustInherit Class AwsSydadexView(Of T)
    Inherits DataTableCronoView

    Private _Client As AmazonClient
    Private CurrentTable As DataTable

    ''' <summary>The account of the SDK's default credentials and region.</summary>
    Protected ReadOnly Property Client As AmazonClient
        Get
            If _Client Is Nothing Then _Client = New AmazonClient()
            Return _Client
        End Get
    End Property

    ''' <summary>Sends the requests and adds the rows (AddRow, AddRows).</summary>
    Public MustOverride Sub FillRows(context As TranspileContext)

    ''' <summary>The properties of T that hold a single value (text, number, date, flag, AWS constant).</summary>
    Public ReadOnly Property ScalarProperties As IEnumerable(Of PropertyInfo)
        Get
            Return GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(p) p.CanRead AndAlso p.GetIndexParameters.Length = 0 AndAlso IsScalar(p.PropertyType))
        End Get
    End Property

    ''' <summary>Columns read from each item; by default its scalar properties.</summary>
    Public Overridable ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return ScalarProperties.Select(Function(p) p.Name)
        End Get
    End Property

    Private Shared Function IsScalar(type As Type) As Boolean
        Dim t = If(Nullable.GetUnderlyingType(type), type)
        Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse
               t Is GetType(Date) OrElse t Is GetType(DateTimeOffset) OrElse t Is GetType(Guid) OrElse
               GetType(ConstantClass).IsAssignableFrom(t)
    End Function

    ''' <summary>Column type of a value type: AWS constants are text, nullables their underlying type.</summary>
    Private Shared Function ColumnType(type As Type) As Type
        Dim t = If(Nullable.GetUnderlyingType(type), type)
        If GetType(ConstantClass).IsAssignableFrom(t) OrElse t.IsEnum Then Return GetType(String)
        Return t
    End Function

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim dt As New DataTable(GetType(T).Name)
            For Each colName As String In PropertyNames
                Dim prop = GetType(T).GetProperty(colName)
                dt.Columns.Add(colName, If(prop Is Nothing, GetType(Object), ColumnType(prop.PropertyType)))
            Next
            Return dt
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        CurrentTable = Me.EmptyTable
        FillRows(context)
        Dim result = CurrentTable
        CurrentTable = Nothing
        Return result
    End Function

    Public Shared Function KeyValue(name As String, value As Object) As KeyValuePair(Of String, Object)
        Return New KeyValuePair(Of String, Object)(name, value)
    End Function

    ''' <summary>
    ''' Adds one row for the item. An extra key that is no column yet becomes one, typed by its
    ''' first value that is not Nothing (Object while there is none).
    ''' </summary>
    Protected Sub AddRow(obj As T, ParamArray extra As KeyValuePair(Of String, Object)())
        If CurrentTable Is Nothing Then CurrentTable = Me.EmptyTable
        Dim row = CurrentTable.NewRow
        For Each colName As String In PropertyNames
            Dim prop = GetType(T).GetProperty(colName)
            row(colName) = ToColumnValue(prop?.GetValue(obj))
        Next
        For Each kv In If(extra, {})
            Dim value = ToColumnValue(kv.Value)
            If Not CurrentTable.Columns.Contains(kv.Key) Then
                CurrentTable.Columns.Add(kv.Key, If(value Is DBNull.Value, GetType(Object), value.GetType))
            ElseIf CurrentTable.Columns(kv.Key).DataType Is GetType(Object) AndAlso value IsNot DBNull.Value AndAlso CurrentTable.Rows.Count = 0 Then
                CurrentTable.Columns(kv.Key).DataType = value.GetType
            End If
            row(kv.Key) = value
        Next
        CurrentTable.Rows.Add(row)
    End Sub

    Protected Sub AddRows(items As IEnumerable(Of T))
        For Each item In If(items, Enumerable.Empty(Of T))
            AddRow(item)
        Next
    End Sub

    Private Shared Function ToColumnValue(value As Object) As Object
        If value Is Nothing Then Return DBNull.Value
        If TypeOf value Is ConstantClass Then Return DirectCast(value, ConstantClass).Value
        If value.GetType.IsEnum Then Return value.ToString
        Return value
    End Function

End Class

''' <summary>The same view base under its newer name.</summary>
Public MustInherit Class AwsCronoView(Of T)
    Inherits AwsSydadexView(Of T)
End Class
