''' <summary>
''' String literal that may carry a one-letter prefix in Stringtype. CodeSql turns it into SQL: the
''' z and Z prefixes unzip or zip the content before quoting, single-line text is quoted after the
''' prefix, and multi-line text is rebuilt from quoted lines joined with char(10). Code uses CodeSql
''' for SQL, and otherwise writes the prefix followed by the CronoSerialize form from ToString.
''' </summary>
Friend Class StringValue
    Inherits ConstantValue

    Friend Cadena As String
    Public Property Stringtype As String

    Public Sub New(v As String)
        Cadena = v
    End Sub

    ''' <summary>
    ''' The text of the literal.
    ''' </summary>
    Friend ReadOnly Property Text As String
        Get
            Return Cadena
        End Get
    End Property

    Public Overrides Function Value() As Object
        Return Cadena
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            Return CodeSql(config.Dialect)
        Else
            If Cadena Is Nothing Then Return "NULL"
            Return StringType & ToString()
        End If

    End Function


    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        If Cadena Is Nothing Then
            Return "NULL"
        ElseIf StringType = "z" Then
            Return Cadena.UnZip.EntreComilla
        ElseIf StringType = "Z" Then
            Return Cadena.Zip.EntreComilla
        ElseIf Not Cadena.HasMultipleLines Then
            Return StringType.EmptyIfNull + Cadena.EntrecomillaSimple
        Else
            ' For example, lines a and b become a quoted a, then +char(10)+, then a quoted b.
            Dim lineas = Cadena.Lineas.Select(
                Function(s) s.EntreComilla).ToList()

            Dim sep = "+char(10)+"
            ' Strings over 200 characters also get a line break in the generated SQL after each
            ' separator.
            If Cadena.Length > 200 Then sep &= vbCrLf
            If lineas.Count < 1000 Then
                ' Casting the first piece to nvarchar(max) makes the whole concatenation
                ' nvarchar(max) in SQL Server, so a long result is not cut short. Lines over 2000
                ' characters are cast as well.
                If Cadena.Length > 3000 Then AddVarcharMaxConversion(lineas)
                Return lineas.Join(sep)
            Else
                ' Gran cadena: las substituimos todas las lineas por un separador inverosimil.
                Dim c = Cadena.UnusedChar
                ' From 1000 lines on, the lines are joined with a character that does not occur in
                ' the text, and a single replace restores the line breaks, so the SQL stays one
                ' literal.
                Dim gigaCadena = Cadena.Lineas.Join(c)

                gigaCadena = gigaCadena.EntreComilla
                Return String.Format("replace({0}, '{1}',char(10))", gigaCadena, c)

            End If

        End If
    End Function

    Private Sub AddVarcharMaxConversion(lineas As List(Of String))
        Dim count = lineas.Count
        For i = 0 To count - 1
            If i = 0 Or lineas(i).Length > 2000 Then
                lineas(i) = String.Format("cast({0} as nvarchar(max))", lineas(i))
            End If
        Next
    End Sub

    Public Overrides Function ToString() As String
        If Cadena Is Nothing Then
            Return "NULL"
        Else
            Return CronoSerialize(Cadena)
        End If
    End Function

End Class
