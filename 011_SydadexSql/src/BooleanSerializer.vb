''' <summary>
''' Wraps a Boolean for the script language, writing it as YES or NO and returning it unchanged from
''' Deserialize. Each constructor reduces one input kind to a Boolean: strings through ToBoolean,
''' integers as nonzero, DBNull as False, script nodes by their value, expressions by evaluating to
''' Boolean, and data tables by their first cell.
''' </summary>
Class BooleanSerializer : Inherits CustomSerializer(Of Boolean) : Implements IDeserializer

    Public Overrides Function Serialize() As String
        Return If(Not Item, "NO", "YES")
    End Function

    Public Sub New(item As Boolean)
        MyBase.New(item)
    End Sub

    Public Sub New(item As Undefined)
        MyBase.New(Nothing)
    End Sub

    Public Sub New(item As String)
        MyBase.new(item.ToBoolean)
    End Sub

    Public Sub New(item As Integer)
        MyBase.New(item <> 0)
    End Sub

    Public Sub New(item As DBNull)
        MyBase.New(False)
    End Sub

    Public Sub New(item As ISingleValueScriptNode)
        MyBase.new(CBool(item.ToValue.Value))
    End Sub

    Public Sub New(item As IExpression)
        MyBase.new(item.Evaluate(Of Boolean))
    End Sub

    Public Sub New(dt As DataTable)
        MyBase.new(dt.FirstCellOrDefault)
    End Sub

    Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function
End Class
