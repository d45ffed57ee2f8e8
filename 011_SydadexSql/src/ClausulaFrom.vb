' Builds the FROM part of a generated query from a table name and alias, an ITable plus the joins
' it needs, or a subquery, and appends its join clauses in list order. Code chooses between the
' normal layout and SqlConAusencias, which is used when MostrarAusencias is set and joins exist.
' The shared NombreAsAlias overloads render a "name alias" fragment, and ClausulaJoin also uses
' them to render join targets.
Imports System.Globalization

Friend Class ClausulaFrom
    Implements IClausulaFrom
    Private nombre As String
    Private nombreAlias As String
    Private _MostrarAusencias As Boolean
    Public Property MostrarAusencias As Boolean
        Get
            Return _MostrarAusencias
        End Get
        Set(value As Boolean)
            _MostrarAusencias = value
        End Set
    End Property
    Public Sub New(tabla As String)
        nombre = tabla
        nombreAlias = String.Empty
    End Sub
    ''' <summary>
    ''' Only the subquery constructors set this, and they leave nombre as Nothing, so Code must emit
    ''' the subquery text in place of a table name.
    ''' </summary>
    Private ReadOnly Subquery As SentenciaSQL
    Public Sub New(subquery As SentenciaSQL)
        Me.Subquery = subquery
    End Sub
    Public Sub New(subquery As SentenciaSQL, joins As IEnumerable(Of ClausulaJoin))
        Me.Subquery = subquery
        Me.ClausulasJoin.AddRange(joins)
    End Sub
    Public Sub New(tabla As String, nAlias As String)
        nombre = tabla
        nombreAlias = nAlias
    End Sub
    Public Sub New(tabla As String, nAlias As String, joins As IEnumerable(Of ClausulaJoin))
        nombre = tabla
        nombreAlias = nAlias
        ClausulasJoin.AddRange(joins)
    End Sub
    Public Sub New(tabla As String, joins As IEnumerable(Of ClausulaJoin))
        nombre = tabla
        nombreAlias = String.Empty
        ClausulasJoin.AddRange(joins)
    End Sub
    ''' <summary>
    ''' Each needed relation becomes a ClausulaJoin whose predicate is rendered with this config.
    ''' TablaCentral is kept so SqlConAusencias can pick out the joins whose Table1 is this very
    ''' object, compared by reference.
    ''' </summary>
    Public Sub New(itabla As ITable, relacionesNecesarias As IEnumerable(Of IJoin), config As Config)
        TablaCentral = itabla
        nombre = itabla.TableName
        nombreAlias = itabla.TableAlias
        ClausulasJoin.AddRange(relacionesNecesarias.Select(Function(r) New ClausulaJoin(r, config)))
    End Sub
    Public Sub New(itabla As ITable)
        TablaCentral = itabla
        nombre = itabla.TableName
        nombreAlias = itabla.TableAlias
    End Sub

    ''' <summary>
    ''' Returns the join predicates with exact (case-sensitive) duplicates removed, in first-seen
    ''' order.
    ''' </summary>
    Friend Function Filtros() As IEnumerable(Of String)
        Return ClausulasJoin.ConvertAll(Function(j) j.ClausulaWhere).Distinct
    End Function
    Public Overrides Function ToString() As String
        Return Me.Code(New Config With {.OutputType = CodeType.SQL})
    End Function

    ''' <summary>
    ''' With exactly one join leaving the central table, it keeps FROM central and emits that join
    ''' through SqlConRightJoin. With several, for example joins T→A and T→B, it yields "FROM A",
    ''' "CROSS JOIN B", then "LEFT JOIN T ON predA AND predB". Other joins are rendered normally in
    ''' between.
    ''' </summary>
    Private Function SqlConAusencias(config As Config) As String
        Dim r As New List(Of String)
        Dim lastRight = ClausulasJoin.Where(Function(cj) cj.Relacion.Table1 Is Me.TablaCentral).ToList
        If lastRight.Count = 1 Then
            r.Add("FROM " & NombreAsAlias(config))
            r.Add(lastRight.Single.SqlConRightJoin)
        Else
            Dim whereinners As New List(Of String)
            For Each cj In ClausulasJoin
                ' The first join that leaves the central table becomes the FROM source, and its
                ' predicate moves into the final LEFT JOIN condition.
                If cj Is lastRight.First Then
                    r.Add("FROM " & cj.TablaJoin)
                    whereinners.Add(cj.ClausulaWhere)
                Else
                    If cj.Relacion.Table1 Is Me.TablaCentral Then
                        r.Add(String.Format("CROSS JOIN {0}", cj.TablaJoin))
                        whereinners.Add(cj.ClausulaWhere)
                    Else
                        r.Add(cj.Sql(config))
                    End If
                End If
            Next
            r.Add(String.Format("LEFT JOIN {0} ON {1}", NombreAsAlias(config), whereinners.JoinAND))
        End If
        Return String.Join(vbNewLine, r)

    End Function

    ''' <summary>
    ''' String-built instances use the stored name and alias. ITable-built ones go through the
    ''' ITable overload, so subquery tables render too.
    ''' </summary>
    Private Overloads Function NombreAsAlias(config As Config) As String
        If TablaCentral Is Nothing Then
            Return NombreAsAlias(nombre, nombreAlias)
        Else
            Return NombreAsAlias(TablaCentral, config)
        End If
    End Function
    ''' <summary>
    ''' A table name takes precedence over a subquery. A subquery is rendered with Code and followed
    ''' by its alias, and EnUnaLinea collapses the whole fragment to one line.
    ''' </summary>
    Public Overloads Shared Function NombreAsAlias(iTabla As ITable, config As Config) As String
        If iTabla.TableName IsNot Nothing Then
            Return ClausulaFrom.NombreAsAlias(iTabla.TableName, iTabla.TableAlias)
        ElseIf iTabla.Subquery IsNot Nothing Then
            Dim tableName = CType(iTabla.Subquery, ScriptNode)
            Return $"({tableName.Code(config)}) {iTabla.TableAlias?.EncorchetaSiToca}".EnUnaLinea
        Else
            Throw New NotImplementedException
        End If
    End Function
    ''' <summary>
    ''' A join built from a relation re-renders its Table2 with a default Config. Otherwise it
    ''' reuses the target text stored in the join.
    ''' </summary>
    Public Overloads Shared Function NombreAsAlias(j As ClausulaJoin) As String
        If j.Relacion IsNot Nothing Then
            Return NombreAsAlias(j.Tabla, New Config)
        Else
            Return j.TablaJoin
        End If
    End Function
    Public Overloads Shared Function NombreAsAlias(nombreTabla As String, aliasTabla As String) As String
        ' A parenthesized multi-line name is moved onto a new line, with each line's end trimmed
        ' and the text indented four spaces.
        If nombreTabla.StartsWith("(", True, CultureInfo.InvariantCulture) AndAlso nombreTabla.Lineas().Count > 1 Then
            nombreTabla = vbCrLf & String.Join(vbCr, nombreTabla.TrimmedEndLines).Tabulado("    ")
        End If
        ' VB string comparison treats Nothing as empty, so a Nothing alias, or one equal to the
        ' name, gives just the name. "Clientes","c" gives "Clientes" plus a space and the alias
        ' after EncorchetaSiToca.
        If aliasTabla = String.Empty Or aliasTabla = nombreTabla Then
            Return nombreTabla
        Else
            Return nombreTabla & " " & aliasTabla.EncorchetaSiToca
        End If
    End Function

    ''' <summary>
    ''' Access output nests the joins. With two joins it gives "FROM ((T", then each join line
    ''' followed by ")". The opening parentheses depend on the Access dialect, and the closing ones
    ''' on JoinsTipoAccess.
    ''' </summary>
    Public Function Code(config As Config) As SqlString Implements IClausulaFrom.Code
            If MostrarAusencias = False Or ClausulasJoin.Count = 0 Then
                Dim l As New List(Of String)
                If Subquery IsNot Nothing Then
                    Dim s = Subquery.SentenciaSql(config)
                    ' A Nothing result from SentenciaSql is rejected with a message saying the
                    ' subquery must be a SELECT.
                    If s Is Nothing Then Throw New CronoException($"La subconsulta debe ser una sentencia SELECT.")
                    l.Add("FROM (")
                    l.Add(s.TrimCrLf.Tabulado.Tabulado)
                    l.Add($") {Subquery.Nombre}".Tabulado)
                ElseIf config.Dialect = SqlDialect.Access Then
                    l.Add("FROM " & New String("("c, ClausulasJoin.Count) & NombreAsAlias(config))
                Else
                    l.Add("FROM " & NombreAsAlias(config))
                End If

                If config.Dialect.JoinsTipoAccess Then
                    l.AddRange(ClausulasJoin.Select(Function(j) j.Sql(config) & ")"))
                Else
                    l.AddRange(ClausulasJoin.Select(Function(j) j.Sql(config)))
                End If
                ' The trailing newline lets the next clause start on its own line.
                Return String.Join(vbNewLine, l) & vbNewLine
            Else
                Return SqlConAusencias(config) & vbNewLine
            End If
        End Function
    ''' <summary>
    ''' List order is output order, and in the Access form each entry takes one of the opening
    ''' parentheses.
    ''' </summary>
    Friend ClausulasJoin As New List(Of ClausulaJoin)
    Private TablaCentral As ITable

End Class
