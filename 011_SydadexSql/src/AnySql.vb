''' <summary>
''' Wraps a raw SQL text as an ISql. SQL returns the text unchanged whatever the config. EsSelect
''' returns the flag given to the constructor or, by default, whether the trimmed, upper-cased text
''' starts with SELECT.
''' </summary>
Friend Class AnySql
    Implements ISql
    Public Property Nombre As String Implements ISql.Nombre
    Public Sub New(sentencia As String)
        Me.Sentencia = sentencia
        _EsSelect = Me.Sentencia.ToUpperInvariant.Trim.StartsWith("SELECT")
    End Sub
    Public Sub New(sentencia As String, esSelect As Boolean)
        Me.Sentencia = sentencia
        _EsSelect = esSelect
    End Sub
    Public Function SQL(config As Config) As String Implements ISql.SQL
        Return Me.Sentencia
    End Function
    Public Property Sentencia As String = Nothing

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return _EsSelect
    End Function
    Private _EsSelect As Boolean
End Class
