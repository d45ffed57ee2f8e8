''' <summary>
''' A node that can stand as the content of a deserialized script: base of the values (br).
''' </summary>
Public MustInherit Class Deserializable
    Inherits ScriptNode
End Class

Public MustInherit Class Expression
    Inherits br
End Class

Public MustInherit Class Value
    Inherits br
End Class

Public MustInherit Class DataValue
    Inherits br
End Class

Public MustInherit Class bp
    Inherits br
End Class

Public MustInherit Class bs
    Inherits br
End Class

Friend MustInherit Class ParameterNode
    Inherits IdentifierValue
End Class

Public MustInherit Class Instruccion
    Inherits ScriptNode
End Class
