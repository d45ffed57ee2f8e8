' Serializers for numeric types, all built on NumberSerializer, which stores the value, writes it
' with ToString and returns it from Deserialize. Each concrete class adds conversions from related
' inputs, and every numeric class accepts a DataTable by converting its FirstCellOrDefault result
' to the target type. The Double, Single and Decimal classes override Serialize to format with the
' invariant culture.
Imports System.Data

Friend MustInherit Class NumberSerializer(Of T)
  Inherits CustomSerializer(Of T)
  Implements IDeserializer

  Public Sub New(ByVal item As T)
    MyBase.New(item)
  End Sub

  Public Overrides Function Serialize() As String
    ' ToString here follows the current culture; Double, Single and Decimal replace it with
    ' invariant formatting so a fraction is always written with a dot.
    Return Me.Item.ToString()
  End Function

  Public Function Deserialize() As Object Implements IDeserializer.Deserialize
    Return Me.Item
  End Function

End Class

Friend Class IntegerSerializer
  Inherits NumberSerializer(Of Integer)
  Implements IDeserializer

  Public Sub New(ByVal item As Integer)
    MyBase.New(item)
  End Sub

  Public Sub New(item As String)
    MyBase.New(item.ToInteger())
  End Sub

  Public Sub New(item As DBNull)
    ' DBNull and NullValue both map to 0, so after construction a NULL input cannot be told apart
    ' from a real zero.
    MyBase.New(0)
  End Sub

  Public Sub New(item As NullValue)
    MyBase.New(0)
  End Sub

  Public Sub New(item As IEnumerable(Of Integer))
    ' Single requires exactly one element and throws for an empty or longer sequence.
    MyBase.New(item.Single)
  End Sub

  Sub New(item As Double)
    ' CInt rounds to the nearest integer with ties to even, so 2.5 becomes 2 and 3.5 becomes 4;
    ' values outside Integer range throw OverflowException.
    MyBase.New(CInt(item))
  End Sub

  Public Sub New(ByVal item As Expression)
    ' The expression is reduced to a value node and its raw Value passed through CInt, with the
    ' same rounding as the Double constructor.
    MyBase.New(CInt(item.ToValue().Value()))
  End Sub

  Sub New(ByVal expr As IExpression)
    ' IExpression inputs are evaluated as Int32 instead of being read as a stored value.
    MyBase.New(expr.Evaluate(Of Int32)())
  End Sub

  Sub New(ByVal item As IntegerValue)
    MyBase.New(CInt(item.Value()))
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Integer))
  End Sub

  Public Function Deserialize() As Object Implements IDeserializer.Deserialize
    Return Me.Item
  End Function
End Class

Friend Class Integer64Serializer
  Inherits NumberSerializer(Of Long)
  Sub New(ByVal item As Long)
    MyBase.New(item)
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Long))
  End Sub
End Class

Friend Class Integer16Serializer
  Inherits NumberSerializer(Of Int16)
  Sub New(ByVal item As Int16)
    MyBase.New(item)
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Int16))
  End Sub
End Class

Friend Class ByteSerializer
  Inherits NumberSerializer(Of Byte)
  Sub New(ByVal item As Byte)
    MyBase.New(item)
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Byte))
  End Sub
End Class

Friend Class SByteSerializer
  Inherits NumberSerializer(Of SByte)
  Sub New(ByVal item As SByte)
    MyBase.New(item)
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), SByte))
  End Sub
End Class

Friend Class ULongSerializer
  Inherits NumberSerializer(Of ULong)
  Sub New(ByVal item As ULong)
    MyBase.New(item)
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), ULong))
  End Sub
End Class

Friend Class UIntegerSerializer
  Inherits NumberSerializer(Of UInteger)
  Sub New(ByVal item As UInteger)
    MyBase.New(item)
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), UInteger))
  End Sub
End Class

Friend Class UShortSerializer
  Inherits NumberSerializer(Of UShort)
  Sub New(ByVal item As UShort)
    MyBase.New(CType(item, UShort))
  End Sub

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), UShort))
  End Sub
End Class

Friend Class DoubleSerializer
  Inherits NumberSerializer(Of Double)
  Sub New(ByVal item As Double)
    MyBase.New(item)
  End Sub

  Public Sub New(item As DBNull)
    MyBase.New(0)
  End Sub

  Public Sub New(item As Decimal)
    MyBase.New(CDbl(item))
  End Sub

  Public Sub New(item As String)
    ' Parsing uses the invariant culture, so "1.5" reads as one and a half whatever the machine
    ' culture is.
    MyBase.New(Convert.ToDouble(item, Globalization.CultureInfo.InvariantCulture))
  End Sub

  Public Sub New(item As Integer)
    MyBase.New(item)
  End Sub

  Public Overrides Function Serialize() As String
    ' Invariant formatting writes 0.25 as "0.25" even where the current culture uses a comma.
    Return Me.Item.ToString(Globalization.CultureInfo.InvariantCulture)
  End Function

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Double))
  End Sub
End Class

Friend Class SingleSerializer
  Inherits NumberSerializer(Of Single)
  Sub New(ByVal item As Single)
    MyBase.New(item)
  End Sub

  Public Overrides Function Serialize() As String
    Return Me.Item.ToString(Globalization.CultureInfo.InvariantCulture)
  End Function

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Single))
  End Sub
End Class

Friend Class DecimalSerializer
  Inherits NumberSerializer(Of Decimal)
  Sub New(ByVal item As Decimal)
    MyBase.New(item)
  End Sub

  Public Sub New(item As Double)
    ' CType from Double to Decimal throws OverflowException for NaN, infinities or magnitudes
    ' beyond the Decimal range.
    MyBase.New(CType(item, Decimal))
  End Sub

  Public Sub New(item As Integer)
    MyBase.New(CType(item, Decimal))
  End Sub

  Public Sub New(item As String)
    ' The string goes through CType, the Visual Basic conversion, not the invariant-culture parse
    ' that DoubleSerializer uses.
    MyBase.New(CType(item, Decimal))
  End Sub

  Public Overrides Function Serialize() As String
    Return Me.Item.ToString(Globalization.CultureInfo.InvariantCulture)
  End Function

  Public Sub New(dt As DataTable)
    MyBase.New(CType(dt.FirstCellOrDefault(), Decimal))
  End Sub
End Class

''' <summary>
''' Writes any script node through its CodeRenreVo text.
''' </summary>
Public Class ScriptNodeSerializer
  Inherits CustomSerializer(Of ScriptNode)

  Public Sub New(ByVal node As ScriptNode)
    MyBase.New(node)
  End Sub

  Public Overrides Function Serialize() As String
    Return Item.CodeRenreVo()
  End Function

End Class
