''' <summary>
''' Base of every node of the syntax tree the parser builds.
''' </summary>
Public MustInherit Class ScriptNode
    Public Property Padre As ScriptNode
    Public Property Location As Location
    Public Property LastLocation As Location

    Friend Overridable Function Code(config As Config) As SqlString
        Return Nothing
    End Function
End Class
