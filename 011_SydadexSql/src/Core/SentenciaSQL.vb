''' <summary>
''' A generated statement with its common table expressions: WITH name AS (...), ... followed by
''' the statement. A SentenciaSQL used inside another one is written without its WITH part (its
''' items are taken up by the outer statement through TodosLosWiths).
''' </summary>
Friend Class SentenciaSQL
    Implements ISql

    Public Property Nombre As String Implements ISql.Nombre
    Public Property Sentencia As ISql
    Public Property [With] As New List(Of SentenciaSQL)
    ''' <summary>
    ''' Set when the ORDER BY of the statement must name the column aliases.
    ''' </summary>
    Public Property UseColumnsAliasToOrderBy As Boolean

    Sub New(nombre As String)
        Me.Nombre = nombre
    End Sub

    Sub New(nombre As String, sentencia As ISql)
        Me.Nombre = nombre
        Me.Sentencia = sentencia
    End Sub

    Sub New(sentencia As ISql)
        Me.Sentencia = sentencia
    End Sub

    Sub New(withs As IEnumerable(Of SentenciaSQL), sentencia As ISql)
        If withs IsNot Nothing Then Me.With.AddRange(withs)
        Me.Sentencia = sentencia
    End Sub

    Sub New(withs As IEnumerable(Of SentenciaSQL), sentencia As String)
        Me.New(withs, New AnySql(sentencia))
    End Sub

    ''' <summary>
    ''' The select the statement is made of (also through a wrapped SentenciaSQL), or Nothing.
    ''' </summary>
    Public ReadOnly Property SentenciaSelect As SentenciaSelect
        Get
            If TypeOf Sentencia Is SentenciaSQL Then Return CType(Sentencia, SentenciaSQL).SentenciaSelect
            Return TryCast(Sentencia, SentenciaSelect)
        End Get
    End Property

    ''' <summary>
    ''' Every WITH item the statement needs, the ones each item needs coming before it.
    ''' </summary>
    Public ReadOnly Property TodosLosWiths As IEnumerable(Of SentenciaSQL)
        Get
            Dim lista As New List(Of SentenciaSQL)
            For Each w In Me.With
                lista.AddRange(w.TodosLosWiths)
                lista.Add(w)
            Next
            If TypeOf Sentencia Is SentenciaSQL Then lista.AddRange(CType(Sentencia, SentenciaSQL).TodosLosWiths)
            Return lista
        End Get
    End Property

    ''' <summary>
    ''' TodosLosWiths with each name once (the first one wins).
    ''' </summary>
    Friend Function TodosLosWithsLimpios(config As Config) As IEnumerable(Of SentenciaSQL)
        Dim vistos As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Return TodosLosWiths.Where(Function(w) w.Nombre Is Nothing OrElse vistos.Add(w.Nombre)).ToList
    End Function

    ''' <summary>
    ''' The statement alone, without its WITH part.
    ''' </summary>
    Friend Function SentenciaSql(config As Config) As String
        If TypeOf Sentencia Is SentenciaSQL Then Return CType(Sentencia, SentenciaSQL).SentenciaSql(config)
        Return Sentencia?.SQL(config)
    End Function

    Friend Function SqlSinWith(config As Config) As String
        Return SentenciaSql(config)
    End Function

    Public Function SQL(config As Config) As String Implements ISql.SQL
        Dim cuerpo = SqlSinWith(config)
        Dim withs = TodosLosWithsLimpios(config).ToList
        If withs.Count = 0 Then Return cuerpo
        ' A WITH item is a query inside parentheses: its statement terminator stays out.
        Dim items = withs.Select(Function(w) $"{w.Nombre.EncorchetaSiToca(config)} AS ({vbCrLf}{w.SqlSinWith(config).TrimCrLf.TrimEnd(";"c).Tabulado}{vbCrLf})")
        Return $"WITH {String.Join("," & vbCrLf, items)}{vbCrLf}{cuerpo}"
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return Sentencia IsNot Nothing AndAlso Sentencia.EsSelect
    End Function

    Public Overrides Function ToString() As String
        Return SQL(New Config)
    End Function
End Class
