''' <summary>
''' Renders one TRUNCATE TABLE statement for the table given at construction, ending in a semicolon
''' with no line break. Nombre is fixed at "TRUNCATE", assigning it throws QueryException, and
''' EsSelect is always False.
''' </summary>
Friend Class SentenciaTruncate
    Implements ISql

    Property NombreTabla As String

    Sub New(ByVal tabla As String)
        Me.NombreTabla = tabla
    End Sub

    Public Property Nombre As String Implements ISql.Nombre
        Get
            Return "TRUNCATE"
        End Get
        Set(ByVal value As String)
            Throw New QueryException("Not aplicable", Nothing)
        End Set
    End Property

    Public Function SQL(ByVal config As Config) As String Implements ISql.SQL
        Return String.Format("TRUNCATE TABLE {0};", NombreTabla.EncorchetaConsiderandoPuntos)
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return False
    End Function
End Class
