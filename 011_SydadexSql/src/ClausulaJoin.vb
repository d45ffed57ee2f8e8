''' <summary>
''' Holds one join of a generated query (join type, target text or subquery, ON predicate) and
''' renders it as SQL. When it is built from an IJoin, Table2 is rendered by
''' ClausulaFrom.NombreAsAlias and the predicate by PredicadoSql. The ITable constructor makes a
''' CROSS JOIN with an empty predicate. Sql checks for CROSS JOIN first, then a subquery, then
''' single- or multi-line target text, indenting nested targets. SqlConRightJoin serves the absences
''' layout of ClausulaFrom, turning INNER into RIGHT JOIN and LEFT into FULL JOIN, so rows of the
''' joined table are kept.
''' </summary>
Friend Class ClausulaJoin
    Public Property JoinType As JoinType

    Public Property TablaJoin As String
    Private ReadOnly subquery As SentenciaSQL
    Public Property ClausulaWhere As String
    Public Property Relacion As IJoin

    Public Sub New(relacion As IJoin, config As Config)
        Me.New(relacion.JoinType, relacion.Table2, relacion.PredicadoSql(config), config)
        Me.Relacion = relacion
    End Sub
    Public Function Tabla() As ITable
        Return Relacion.Table2
    End Function
    Friend Sub New(itabla As ITable, config As Config)
        Me.New(JoinType.CrossJoin, itabla, "", config)
    End Sub
    Private Sub New(tipoJoin As JoinType, itabla As ITable, where As String, config As Config)
        If itabla Is Nothing Then Throw New QueryException("Relación mal deifnida. Falta especificar una tabla.", Nothing)
        Me.JoinType = tipoJoin
        Me.TablaJoin = ClausulaFrom.NombreAsAlias(itabla, config)
        Me.ClausulaWhere = where

    End Sub

    Public Sub New(tipoJoin As JoinType, query As SentenciaSQL, where As String)
        Me.JoinType = tipoJoin
        Me.subquery = query
        Me.ClausulaWhere = where
    End Sub
    Public Sub New(tipoJoin As JoinType, tabla As String, where As String)
        Me.JoinType = tipoJoin
        Me.TablaJoin = tabla
        Me.ClausulaWhere = where
    End Sub

    Public Overrides Function ToString() As String
        Return Sql(New Config With {.OutputType = CodeType.SQL})
    End Function
    Public Function Sql(config As Config) As String
        If Me.JoinType = JoinType.CrossJoin Then
            Return StringUtils.Format("CROSS JOIN {0}", TablaJoin)
        ElseIf Me.subquery IsNot Nothing Then
            Dim sText As New Text.StringBuilder
            sText.AppendLine($"{Me.JoinType.DescriptionAttribute} (")
            sText.AppendLine(subquery.SQL(config).Tabulado.Tabulado)
            sText.AppendLine($") {subquery.Nombre.EncorchetaSiToca} ON {Me.ClausulaWhere.EnUnaLinea}".Tabulado)
            Return sText.ToString
        Else
            If TablaJoin.Lineas.Count = 1 Then
                Return StringUtils.Format("{0} {1} ON ({2})", Me.JoinType.DescriptionAttribute,
                                      TablaJoin, Me.ClausulaWhere).EnUnaLinea
            Else
                'AJUSTAMOS EL ANIDADO
                Return StringUtils.Format("{0} {1} ON ({2})", Me.JoinType.DescriptionAttribute,
                                      vbCrLf & TablaJoin.Tabulado.TrimCrLf, Me.ClausulaWhere.EnUnaLinea)
            End If
        End If
    End Function
    Public Function SqlConRightJoin() As String
        Dim dJoin As String = Me.JoinType.DescriptionAttribute
        If Me.JoinType = JoinType.InnerJoin Then
            dJoin = "RIGHT JOIN"
        ElseIf Me.JoinType = JoinType.LeftJoin Then
            dJoin = "FULL JOIN"
        End If
        Return StringUtils.Format("{0} {1} On ({2})", dJoin, TablaJoin, Me.ClausulaWhere)
    End Function
End Class
