''' <summary>
''' Holds the simple-value serializers of the script language, each wrapping one value and writing
''' it as script text. ICustomSerialize objects are written by serializing what SerializeAs returns;
''' dates and DateTimeOffsets as d'...' around their Iso8601 text; DBNull as NULL; SelectAll as
''' SELECT_ALL. Dictionaries become DICTIONARY ( with one indented key=value line per non-null entry
''' and a closing parenthesis, or Nothing when no entry has a value. The deserializing classes
''' reduce inputs to their type: DBNull gives Nothing for Date but DateTimeOffset.MinValue, and a
''' plain Dictionary is copied key by key into a new StringDictionary, each value passed through
''' GetType(String).CreateFrom.
''' </summary>
Class CustomSerializer : Inherits CustomSerializer(Of ICustomSerialize)
    Sub New(item As ICustomSerialize)
        MyBase.New(item)
    End Sub

    Public Overrides Function Serialize() As String
        Return CronoConvert.CronoSerialize(Item.SerializeAs)
    End Function

End Class
Friend Class DateSerializer : Inherits CustomSerializer(Of Date) : Implements IDeserializer

    Public Overrides Function Serialize() As String
        'd'ISO'
        Return $"d'{Item.Iso8601}'"
    End Function
    Public Sub New(item As Date)
        MyBase.New(item)
    End Sub

    Public Sub New(item As String)
        MyBase.new(item.ToDate)
    End Sub

    Public Sub New(item As ISingleValueScriptNode)
        MyBase.new(CDate(item.ToValue.Value))
    End Sub

    Public Sub New(item As DBNull)
        MyBase.new(Nothing)
    End Sub

    Public Sub New(item As IExpression)
        MyBase.new(item.Evaluate(Of Date))
    End Sub

    Public Sub New(dt As DataTable)
        MyBase.new(dt.FirstCellOrDefault)
    End Sub

    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function
End Class
Class DatetimeOffsetSerializer : Inherits CustomSerializer(Of DateTimeOffset) : Implements IDeserializer
    Public Overrides Function Serialize() As String
        'd'ISO'
        Return $"d'{Item.Iso8601}'"
    End Function
    Public Sub New(item As DateTimeOffset)
        MyBase.New(item)
    End Sub

    Public Sub New(item As String)
        MyBase.new(CType(item.ToDate, DateTimeOffset))
    End Sub


    Public Sub New(item As DBNull)
        MyBase.New(DateTimeOffset.MinValue)
    End Sub

    Public Sub New(item As IExpression)
        MyBase.new(item.Evaluate(Of DateTimeOffset))
    End Sub
    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function
End Class
Class DbNullSerializer : Inherits CustomSerializer(Of DBNull)
    Public Overrides Function Serialize() As String
        Return "NULL"
    End Function
    Public Sub New(item As DBNull)
        MyBase.New(item)
    End Sub
End Class
Class SelectAllSerializer : Inherits CustomSerializer(Of SelectAll)
    Public Overrides Function Serialize() As String
        Return "SELECT_ALL"
    End Function
    Public Sub New(item As SelectAll)
        MyBase.New(item)
    End Sub
End Class
Class StringDictionarySerializerOfT(Of T) : Inherits CustomSerializer(Of StringDictionary(Of T)) : Implements IDeserializer
    Public Sub New(item As StringDictionary(Of T))
        MyBase.New(item)
    End Sub

    Public Sub New(item As Dictionary)
        MyBase.new(ToStringDictionary(item))
    End Sub
    'asigura que los objetos referencia no se pasan por referencia
    Protected Shared Function ToStringDictionary(dictionary As IDictionary) As StringDictionary(Of T)
        Dim element = New StringDictionary(Of T)
        For Each o In dictionary.Keys
            element.Add(o, CType(GetType(String).CreateFrom(dictionary(o), Nothing), T))
        Next
        Return element
    End Function
    Public Overrides Function Serialize() As String
        Dim keys = Item.Keys.Where(Function(k) Item(k) IsNot Nothing).ToList
        If keys.Count = 0 Then Return Nothing
        Dim pairs = keys.Select(Function(key) $"{key.EncorchetaSiToca()}={CronoConvert.CronoSerialize(Item(key))}").ToList

        Dim sb As New Text.StringBuilder
        sb.AppendLine("DICTIONARY (")
        sb.AppendLine(String.Join("," & vbCrLf, pairs).Tabulado)
        sb.Append(")")
        Return sb.ToString
    End Function
    Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function
End Class
Class DictionarySerializer : Inherits CustomSerializer(Of Dictionary)
    Public Sub New(item As Dictionary)
        MyBase.New(item)
    End Sub
    Public Overrides Function Serialize() As String
        '() es un dictionario
        Dim keys = Item.Keys.Where(Function(k) Item(k) IsNot Nothing).ToList
        If keys.Count = 0 Then Return Nothing
        Dim pairs = keys.Select(Function(key) $"{key.EncorchetaSiToca()}={CronoConvert.CronoSerialize(Item(key))}").ToList

        Dim sb As New Text.StringBuilder
        sb.AppendLine("DICTIONARY (")
        sb.AppendLine(String.Join("," & vbCrLf, pairs).Tabulado)
        sb.Append(")")
        Return sb.ToString
    End Function
End Class
Class StringDictionarySerializerOfObject : Inherits StringDictionarySerializerOfT(Of Object)

    Public Sub New(item As StringDictionary(Of Object))
        MyBase.New(item)
    End Sub
End Class
Class StringDictionarySerializerOfString : Inherits StringDictionarySerializerOfT(Of String)

    Public Sub New(item As StringDictionary(Of String))
        MyBase.New(item)
    End Sub

    Public Sub New(item As Dictionary)
        MyBase.new(ToStringDictionary(item))
    End Sub
End Class
