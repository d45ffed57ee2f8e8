''' <summary>
''' Holds an integer literal as a Long. It gives a 32-bit value when one fits and prints as plain
''' decimal text in every mode and dialect.
''' </summary>
Class IntegerValue
    Inherits ConstantValue

    Private ReadOnly Entero As Long

    Public Sub New(v As Long)
        Entero = v
    End Sub

    Public Overrides Function Value() As Object
        ' Values within Int32 range come back as Integer, so 5 gives an Integer and 3000000000
        ' stays a Long.
        If Entero >= Integer.MinValue And Entero <= Integer.MaxValue Then
            Return Global.System.Convert.ToInt32(Entero)
        Else
            Return Entero
        End If
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return ToString()
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        ' The dialect is ignored because a decimal integer needs no dialect-specific form.
        Return ToString()
    End Function

    Public Overrides Function ToString() As String
        Return Entero.ToString()
    End Function
End Class
