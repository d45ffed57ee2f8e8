''' <summary>
''' Holds either a collation or a SET option for ALTER DATABASE. Code returns the collation's code
''' when one is set, and otherwise builds a SET clause.
''' </summary>
Friend Class DatabaseAlteration
    Inherits ScriptNode
    ReadOnly DataBaseParameter As DatabaseParameterName
    ReadOnly Value As String
    ReadOnly Termination As Termination
    ReadOnly Collation As Collation
    Sub New(collation As Collation)
        Me.Collation = collation
    End Sub
    Sub New(dbParam As DatabaseParameterName, value As String, termination As Termination)
        DataBaseParameter = dbParam
        Me.Value = value
        Me.Termination = termination
    End Sub
    Friend Overrides Function Code(config As Config) As SqlString
        If Not Me.Collation Is Nothing Then
            Return Me.Collation.Code(config)
        End If
        Dim param = CStr(DataBaseParameter.Code(config))
        Dim msg As New List(Of String) From {"SET", param}
        If Not Value.IsNullOrEmpty Then
            msg.Add(Value)
        End If
        ' Termination is tested as a Boolean, so its zero value adds no WITH clause.
        If Termination Then
            'WITH NO_WAIT
            msg.Add($"WITH {Termination.DescriptionAttribute}")
        End If
        ' For example, a parameter coding as P with value V and no termination gives "SET P V;".
        ' An empty value gives "SET P;".
        Return msg.JoinSpace & ";"
    End Function
End Class
