''' <summary>
''' Writes byte arrays and query objects as script text. Bytes become 0x plus hex pairs without
''' separators, so {1, 171} yields 0x01AB. CronoConsultaSerializer and SelectStmSerializer both
''' render through RenreVo and hand back their item from Deserialize. A statement list reaches them
''' only with exactly one instruction, which Single enforces by throwing; that instruction is cast
''' to UnionStatement and its SelectStatement taken. A bare UnionStatement is unwrapped the same
''' way, and a unary expression's content is converted to ICronoConsulta first.
''' </summary>
Class BytesSerializer : Inherits CustomSerializer(Of Byte())
    Sub New(ByVal item() As Byte)
        MyBase.New(item)
    End Sub
    Overrides Function Serialize() As String
        Return "0x" & System.BitConverter.ToString(Item).Replace("-", "")
    End Function
End Class

Class CronoConsultaSerializer : Inherits CustomSerializer(Of ICronoConsulta)
    Implements IDeserializer

    Sub New(item As ICronoConsulta)
        MyBase.New(item)
    End Sub
    Sub New(item As String)
        MyBase.New(item.ToCronoConsulta)
    End Sub
    Sub New(item As StatementList)
        Me.New(item.Instrucciones)
    End Sub

    Sub New(item As IEnumerable(Of IInstruccion))
        Me.New(item.Single.Cast(Of UnionStatement).SelectStatement)
    End Sub
    Sub New(item As ExpressionUnary)
        Me.New(item.Content.ConvertTo(Of ICronoConsulta)(Nothing))
    End Sub

    Overrides Function Serialize() As String
        Return Item.RenreVo()
    End Function

    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function

End Class

Class SelectStmSerializer : Inherits CustomSerializer(Of SelectStm) : Implements IDeserializer

    Sub New(item As SelectStm)
        MyBase.New(item)
    End Sub

    Sub New(item As StatementList)
        Me.New(item.Instrucciones.Single.Cast(Of UnionStatement).SelectStatement)
    End Sub
    Sub New(item As UnionStatement) 'por si hay un error y se interpreta una union
        Me.New(item.SelectStatement)
    End Sub

    Overrides Function Serialize() As String
        Return Item.RenreVo()
    End Function

    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Return Item
    End Function
End Class
