''' <summary>
''' Base for data-manipulation statements that can serve as a procedure body. SentenciasDml flattens
''' the statement into the node list a body holds: a BlockStatement gives the nodes of its Content,
''' and any other statement gives itself as a one-element list. IdentificadorPrincipal returns the
''' main identifier's FullName.
''' </summary>
Friend MustInherit Class DMLStm
    Inherits SqlStm
    Implements IProcedureBody

    Friend Sub New(t As InstructionType)
        MyBase.New(t)
    End Sub

    Friend Sub New(t As InstructionType, mainIdentifier As Identifier)
        MyBase.New(t, mainIdentifier)
    End Sub

    Private Function IProcedureBody_SentenciasDml() As IEnumerable(Of ScriptNode) Implements IProcedureBody.SentenciasDml
        Dim nodos As IEnumerable(Of ScriptNode)
        If TypeOf Me Is BlockStatement Then
            Dim bloque As BlockStatement = CType(Me, BlockStatement)
            If bloque.Content IsNot Nothing Then
                nodos = bloque.Content.Nodes
            Else
                nodos = New ScriptNode() {bloque.Content}
            End If
        Else
            nodos = New ScriptNode() {Me}
        End If
        Return nodos
    End Function

    Public Function IdentificadorPrincipal() As String
        Return If(TypeOf Me Is SqlStm, Me.MainIdentifier.FullName, String.Empty)
    End Function
End Class
