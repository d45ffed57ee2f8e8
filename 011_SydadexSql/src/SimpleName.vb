''' <summary>
''' Base for one-part names. A name fully wrapped in brackets is stored unbracketed, Code
''' re-brackets it for config.ActualDialect through EncorchetaSiToca, and Key uppercases it for
''' case-insensitive lookup.
''' </summary>
Public MustInherit Class SimpleName
    Inherits ScriptNode

    Public Property Name As String
    Public Sub New(ByVal nombre As String)
        If nombre IsNot Nothing AndAlso nombre.StartsWith("[") AndAlso nombre.EndsWith("]") Then
            Name = nombre?.Desencorcheta
        Else
            Name = nombre
        End If
    End Sub
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        Dim dialect = config.ActualDialect
        Return Name.EncorchetaSiToca(dialect)
    End Function

    Public Function Key() As String
        Return Name.ToUpperInvariant.EncorchetaSiToca
    End Function

End Class
