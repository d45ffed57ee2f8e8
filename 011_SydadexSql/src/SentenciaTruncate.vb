''' <summary>
''' Renders TRUNCATE TABLE for one table name with a closing semicolon; config is unused, the Nombre
''' setter throws QueryException, and EsSelect is always False.
''' </summary>
Friend Class SentenciaTruncate
    Implements ISql

    Public Property NombreTabla As String

    Public Sub New(tabla As String)
        Me.NombreTabla = tabla
    End Sub

    Public Property Nombre() As String Implements ISql.Nombre
        Get
            Return "TRUNCATE"
        End Get
        Set(value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(config As Config) As String Implements ISql.SQL
        Return $"TRUNCATE TABLE {NombreTabla.EncorchetaConsiderandoPuntos()};"
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
