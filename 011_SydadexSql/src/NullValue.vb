''' <summary>
''' Literal values of the expression tree, built on the shared base ConstantValue. The base has no
''' subexpressions, reports itself as constant and evaluates to Value(). Each subclass renders
''' itself in two ways: CodeSql gives the text for one SQL dialect, and Code usually uses
''' config.IsSql to choose between that SQL text and the library's own serialized notation.
''' NullValue, UndefinedValue and SelectAllValue set EsConstante back to False, and all three render
''' as NULL in SQL.
''' </summary>
Friend MustInherit Class ConstantValue
    Inherits br
    Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
        Return New List(Of Expression)
    End Function

    Public MustOverride Function CodeSql(dialect As SqlDialect) As String

    Public Overrides Function EsConstante() As Boolean
        Return True
    End Function

    Friend Overrides Function Evaluate(config As Config) As Object
        Return Value()
    End Function
End Class


''' <summary>
''' Valores Hexadecimales. '0xDC2A43971B7E56AC9671348FBC'.
''' </summary>
Friend Class HexValue
    Inherits ConstantValue
    ''' <summary>
    ''' Kept exactly as written. The same text goes out in both notations.
    ''' </summary>
    Private ReadOnly HexData As String
    Public Sub New(hex As String)
        HexData = hex
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return HexData
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Return HexData
    End Function

    Public Overrides Function Value() As Object
        ' ToByteArray converts the hex text into bytes again on every call to Value.
        Return HexData.ToByteArray()
    End Function

End Class

Friend Class FloatValue
    Inherits ConstantValue

    Public Numero As Double
    ''' <summary>
    ''' The literal as it was originally written, when known. Code prefers it, so 1.50 is echoed as
    ''' 1.50, while CodeSql always reserializes Numero.
    ''' </summary>
    Public Formateado As String

    Public Sub New(v As Double, formateado As String)
        Numero = v
        Me.Formateado = formateado
    End Sub

    Public Sub New(v As Double)
        Numero = v
    End Sub

    Public Overrides Function Value() As Object
        Return Numero
    End Function

    Public Overrides Function ToString() As String
        Return Numero.CronoSerialize
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If Formateado IsNot Nothing Then Return Formateado Else Return ToString()
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Return ToString()
    End Function

End Class

Friend Class TextValue
    Inherits ConstantValue
    Friend Cadena As String

    Public Sub New(v As String)
        ' Surrounding quotes are stripped once, here, so Cadena and Value hold the bare text.
        Cadena = v.QuitaComillas
    End Sub

    Public Overrides Function Value() As Object
        Return Cadena
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Return Cadena
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            Return Cadena
        Else
            ' Outside SQL the text is wrapped in backticks, so abc becomes `abc`.
            Return String.Format("`{0}`", Cadena)
        End If
    End Function


End Class

Friend Class DateValue
    Inherits ConstantValue

    Friend ReadOnly Fecha As Date
    Friend ReadOnly DateLiteral As String

    Public Sub New(dateLiteral As String)
        Me.DateLiteral = dateLiteral

        Try
            ' Any parse failure is rethrown as a QueryException that names the literal.
            Fecha = dateLiteral.ToDate
        Catch ex As Exception
            Throw New QueryException(String.Format("Formato fecha no reconocido: '{0}'", dateLiteral), Nothing)
        End Try
    End Sub

    Public Overrides Function Value() As Object
        Return Fecha
    End Function


    Public Sub New(fecha As Date)
        Me.Fecha = fecha
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim dialect = config.ActualDialect
        If config.IsSql Then
            Return CodeSql(dialect)
        Else
            Return Fecha.CronoSerialize
        End If
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Dim sql As String
        ' Exactly midnight takes a date-only form. Any other time of day, even a fraction of a
        ' second past midnight, makes TotalSeconds nonzero and takes a cast to a date-time type.
        If Fecha.TimeOfDay.TotalSeconds = 0 Then
            If dialect = SqlDialect.SQLServer Then
                sql = String.Format("CAST('{0}' AS datetime)", Fecha.IsoFormat)
            ElseIf dialect = SqlDialect.Access Then
                sql = String.Format("CDATE('{0}')", Fecha.Iso8601)
            ElseIf dialect = SqlDialect.Oracle Then
                sql = String.Format("TO_DATE('{0}','yyyymmdd')", Fecha.IsoFormat)
            ElseIf dialect = SqlDialect.MySql Then
                sql = String.Format("STR_TO_DATE('{0}','%Y%m%d')", Fecha.IsoFormat)
            Else
                ' Dialects not listed above fall back to the standard CAST AS date.
                sql = String.Format("CAST('{0}' AS date)", Fecha.IsoFormat)
            End If
        Else
            ' Non-local times drop their offset and sub-millisecond digits and become datetime.
            ' Local times parse the original literal again to keep its offset. PostgreSQL and DuckDB
            ' call those types timestamp and timestamptz.
            Dim postgresLike = dialect = SqlDialect.Postgres OrElse dialect = SqlDialect.DuckDB
            If Not Fecha.IsLocalTime Then
                sql = String.Format("CAST('{0}' AS {1})", Fecha.TruncateMicroseconds.TrimOffset.Iso8601, If(postgresLike, "timestamp", "datetime"))
            Else
                Dim fechaLocal = DateLiteral.ToDatetimeOffset
                sql = String.Format("CAST('{0}' AS {1})", fechaLocal.Iso8601, If(postgresLike, "timestamptz", "datetimeoffset"))
            End If
        End If
        Return sql
    End Function
End Class

Friend Class BooleanValue
    Inherits ConstantValue
    Friend Bit As Boolean

    Public Sub New(bit As Boolean)
        Me.Bit = bit
    End Sub

    Public Sub New(v As String)
        ' Only "yes", in any letter case, gives True; every other string gives False.
        Me.New(If(v.ToUpperInvariant = "YES", True, False))
    End Sub

    Public Overrides Function Value() As Object
        Return Bit
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then
            ' The SQL text depends on the dialect, while the other notation uses CronoSerialize.
            Return CodeSql(config.Dialect)
        Else
            Return Bit.CronoSerialize
        End If
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        ' TRUE/FALSE where the dialect has a boolean type (a boolean column compared with 1 fails there), else 1/0.
        If dialect.HasBooleanType Then Return If(Bit, "TRUE", "FALSE")
        Return If(Bit = False, "0", "1")
    End Function
End Class


Friend Class NullValue
    Inherits ConstantValue
    Public Sub New()
        ' Sin nada aún
    End Sub

    Public Overrides Function Value() As Object
        ' Evaluates to DBNull.Value, the ADO.NET marker for a database null.
        Return DBNull.Value
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Return "NULL"
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Return "NULL"
    End Function

    Public Overrides Function EsConstante() As Boolean
        Return False
    End Function
End Class


Friend Class UndefinedValue
    Inherits ConstantValue

    Public Sub New()
        ' Sin nada aún
    End Sub

    Public Overrides Function Value() As Object
        Return Undefined.Value
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' SQL has no undefined value, so it becomes NULL there, while the library's own notation
        ' keeps the word UNDEFINED.
        If config.IsSql Then Return "NULL" Else Return "UNDEFINED"
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Return "NULL"
    End Function

    Public Overrides Function EsConstante() As Boolean
        Return False
    End Function

End Class


Friend Class SelectAllValue
    Inherits ConstantValue

    Public Sub New()
        ' Sin nada aún
    End Sub

    Public Overrides Function Value() As Object
        Return SelectAll.Value
    End Function

    ''' <summary>
    ''' Overrides br.EsSelectAll, which otherwise looks through ExpressionList; this literal is the
    ''' select-all marker itself.
    ''' </summary>
    Friend Overrides Function EsSelectAll(config As Config) As Boolean
        Return True
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        If config.IsSql Then Return CodeSql(config.Dialect) Else Return "SELECT_ALL"
    End Function

    Public Overrides Function CodeSql(dialect As SqlDialect) As String
        Return "NULL"
    End Function

    Public Overrides Function EsConstante() As Boolean
        Return False
    End Function
End Class
