''' <summary>
''' Wraps any script node as a result set. Its code is the node's code with trailing whitespace
''' trimmed, and it is put in parentheses only for SQL output. Its default alias is the node's own
''' alias when the node is a SelectTable, otherwise "a".
''' </summary>
Class CustomResultSet
    Inherits ResultSet
    Friend ReadOnly Custom As ScriptNode
    Public Sub New(custom As ScriptNode)
        Me.Custom = custom
    End Sub
    Friend Overrides Function Code(config As Config) As SqlString
        Dim aux = Custom.Code(config).ToString.TrimEndWhitespaces
        If config.IsSql Then aux = aux.Parenthesis
        Return aux
    End Function
    Public Overrides ReadOnly Property DefaultTableAlias As String
        Get
            If TypeOf Custom Is SelectTable Then
                Return CType(Custom, SelectTable).AliasName
            Else
                Return "a"
            End If
        End Get
    End Property

End Class
