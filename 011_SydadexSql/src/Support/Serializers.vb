''' <summary>
''' Writes one value of type T as RenreVo text. CurrentDomain.DicSerializers registers every
''' concrete subclass as the serializer of its T; the constructors a subclass declares say from
''' which values it can be built when reading (see ExtensionesDeType.CreateFrom).
''' </summary>
Public MustInherit Class CustomSerializer(Of T)
    Implements ISerializer

    Private _Item As T

    Protected Sub New()
    End Sub

    Public Sub New(item As T)
        _Item = item
    End Sub

    <NoSerialize>
    Public Overridable Property Item As T
        Get
            Return _Item
        End Get
        Set(value As T)
            _Item = value
        End Set
    End Property

    Public MustOverride Function Serialize() As String Implements ISerializer.Serialize

    ''' <summary>The SDL text of any value (what a serializer writes for the parts of its item).</summary>
    Protected Shared Function CronoSerialize(Of TValue)(value As TValue) As String
        Return SydadexConvert.SydadexSerialize(value)
    End Function

    ''' <summary>The form for a table cell; the same text unless the serializer says otherwise.</summary>
    Public Overridable Function SerializeTabular() As String Implements ISerializer.SerializeTabular
        Return Serialize()
    End Function

End Class

''' <summary>
''' A serializer that is itself an SDL object: the subclass carries the SDL attribute and the
''' properties that stand for its Item (CultureInfoSerializer: CULTURE (Name='es-ES')). Reading
''' builds the subclass, sets those properties and hands on Item.
''' </summary>
Public MustInherit Class Serializer(Of T)
    Inherits CustomSerializer(Of T)
    Implements IDeserializer

    Protected Sub New()
    End Sub

    Public Sub New(item As T)
        MyBase.New(item)
    End Sub

    Public Overrides Function Serialize() As String
        Return New SdlSerializer(Me).Serialize()
    End Function

    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function

End Class

''' <summary>A value written as a quoted text literal: 'text', with the quote doubled inside.</summary>
Public Class StringSerializer(Of T)
    Inherits CustomSerializer(Of T)

    Public Sub New(item As T)
        MyBase.New(item)
    End Sub

    Public Shared Function EntreComilla(text As String) As String
        Return text.EntrecomillaSimple
    End Function

    Public Overrides Function Serialize() As String
        If Item Is Nothing Then Return "NULL"
        Return EntreComilla(Item.ToString)
    End Function

    Public Overrides Function SerializeTabular() As String
        Return Item?.ToString
    End Function

End Class

Public Class StringSerializer
    Inherits StringSerializer(Of String)

    Public Sub New(item As String)
        MyBase.New(item)
    End Sub

End Class

''' <summary>
''' Writes an object of an SDL type as NAME (Property=value, ...): its serializable properties in
''' their order, those without a value left out (and the empty or default ones when the property
''' asks for it). The object goes in one line when its type is InOneLine or when every property
''' fits in one line and none holds another SDL object; otherwise one property per line.
''' </summary>
Public Class SdlSerializer
    Implements ISerializer

    Private ReadOnly Item As Object
    Private ReadOnly ItemType As Type

    Public Sub New(item As Object)
        Me.New(item, item.GetType)
    End Sub

    ''' <summary>itemType is the type whose SDL name and properties are written (an SDL base or interface of the item).</summary>
    Public Sub New(item As Object, itemType As Type)
        Me.Item = item
        Me.ItemType = If(itemType.SerializationType, itemType)
    End Sub

    ''' <summary>The SDL name as the object type is written (in brackets when it has spaces: [TABLE COLUMN]).</summary>
    Private ReadOnly Property Name As String
        Get
            Return ItemType.SdlName.EncorchetaSiToca
        End Get
    End Property

    Private Class PropertyLine
        Public Text As String
        Public IsObject As Boolean
        Public NotInOneLine As Boolean
    End Class

    Private Function PropertyLines() As List(Of PropertyLine)
        Dim lines As New List(Of PropertyLine)
        If TypeOf Item Is IDictionary Then
            ' A dictionary (an ExpressionDictionary header) has its entries as properties.
            Dim dic = DirectCast(Item, IDictionary)
            For Each key In dic.Keys
                Dim value = dic(key)
                If value Is Nothing Then Continue For
                Dim text = SydadexConvert.SydadexSerialize(key.ToString, value)
                If text IsNot Nothing Then lines.Add(New PropertyLine With {.Text = text, .IsObject = value.GetType.UseSdlSerializer})
            Next
            Return lines
        End If
        Dim defaultInstance As Object = Nothing
        Dim defaultRead = False
        For Each p In ItemType.GetSerializableProperties
            Dim value = p.GetValue(Item)
            If value Is Nothing Then Continue For
            If p.HasAttribute(Of DontSerializeEmpty) Then
                If TypeOf value Is String AndAlso CStr(value).Length = 0 Then Continue For
                If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String AndAlso Not CType(value, IEnumerable).Cast(Of Object).Any Then Continue For
            End If
            If p.HasAttribute(Of DontSerializeDefaultValue) OrElse ItemType.HasAttribute(Of DontSerializeDefaultProperties) Then
                If Not defaultRead Then
                    defaultInstance = Item.GetType.DefaultInstance
                    defaultRead = True
                End If
                Dim defaultValue = p.DefaultValueOf(defaultInstance)
                If SydadexConvert.IsEqual(value, defaultValue) Then Continue For
            End If
            value = p.ConvertValueForSerializeEncrypted(p.ConvertValueForSerializeAsString(value))
            Dim text = SydadexConvert.SydadexSerialize(p.Name, value)
            If text Is Nothing Then Continue For
            lines.Add(New PropertyLine With {
                .Text = text,
                .IsObject = value.GetType.UseSdlSerializer,
                .NotInOneLine = p.HasAttribute(Of DontSerializeInOneLine)})
        Next
        Return lines
    End Function

    Public Function Serialize() As String Implements ISerializer.Serialize
        If ItemType.HasAttribute(Of SerializeEncryptedAttrribute) Then
            Dim plain = SerializeObject()
            Return $"{Name} (Data={SydadexConvert.SydadexSerialize(plain.Encrypt(Nothing))})"
        End If
        Return SerializeObject()
    End Function

    Private Function SerializeObject() As String
        Dim lines = PropertyLines()
        If lines.Count = 0 Then Return $"{Name} ()"
        Dim multiline = lines.Any(Function(l) l.IsObject OrElse l.NotInOneLine OrElse l.Text.HasMultipleLines)
        Dim forcedOneLine = ItemType.SerializeInOneLine AndAlso Not lines.Any(Function(l) l.NotInOneLine)
        If forcedOneLine OrElse Not multiline Then
            Return $"{Name} ({String.Join(", ", lines.Select(Function(l) l.Text)).EnUnaLinea})"
        End If
        Dim sb As New Text.StringBuilder
        sb.Append($"{Name} ")
        sb.AppendTabulatedLinesInParentheses(String.Join("," & vbCrLf, lines.Select(Function(l) l.Text)))
        Return sb.ToString
    End Function

    Public Function SerializeTabular() As String Implements ISerializer.SerializeTabular
        Return Serialize().EnUnaLinea
    End Function

    ''' <summary>The property assignments alone, one a line (the form of a file's header).</summary>
    Public Function SerializeProperties() As String
        Return String.Join(vbCrLf, PropertyLines().Select(Function(l) l.Text))
    End Function

    ''' <summary>The property assignments alone, comma separated in one line (the form of parameters).</summary>
    Public Function CronoSerializeParams() As String
        Return String.Join(", ", PropertyLines().Select(Function(l) l.Text.EnUnaLinea))
    End Function

End Class
