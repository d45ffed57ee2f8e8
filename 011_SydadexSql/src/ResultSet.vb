''' <summary>
''' Base for every row source a QueryTable reads from. Subclasses must supply their default alias
''' and their own Code, because the base Code throws. Materialization defaults to parsing a SELECT *
''' over CodeRenreVo, and IsCronoView and BaseQuery give neutral defaults.
''' </summary>
Friend MustInherit Class ResultSet
    Inherits ScriptNode
    Public MustOverride ReadOnly Property DefaultTableAlias As String


    Protected Function Parenthesis(query As String) As String
        Return "(".AgregaTabulado(query) & ")"
    End Function


    Friend Overrides Function Code(config As Config) As SqlString
        Throw New NotExpectedException

    End Function
    Friend Overridable Function SentenciaMaterializable() As SelectStm
        Return $"SELECT * FROM {Me.CodeRenreVo}".ParseSingleSelect(Nothing)
    End Function

    Public Overridable Function IsCronoView() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The query the result set reads from; its code by default.
    ''' </summary>
    Public Overridable Function BaseQuery(config As Config) As SqlString
        Return Code(config)
    End Function
End Class
