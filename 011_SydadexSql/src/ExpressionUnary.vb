''' <summary>
''' Wraps one value node with an optional sign, collation, filter clause and using clause, and
''' forwards most behaviour to that content. In SQL mode, code is the sign for - or ~, then the
''' content code and collation. Otherwise the filter clause is appended and the using clause wraps
''' the result in parentheses. ColumnIdentifier returns a non-variable identifier only when there is
''' no sign and no filter, and Campos, IntraIndicadores and EsIndicador follow that column.
''' EsIndicador caches its answer, and TablasAdicionales collects using-clause tables from this node
''' and each ancestor reached through Padre.
''' </summary>
Class ExpressionUnary
    Inherits Expression
    Friend Content As br
    Friend Sign As String
    Private UsingClause As UsingClause
    Private Collation As Collation
    Friend FilterClause As ColumnFilterClause

    Public Sub New(v As br, s As String)
        Content = v
        Sign = s
        FilterClause = Nothing
    End Sub

    Public Function ContentIsType(Of T)() As Boolean
        Return TypeOf Me.ContentValue Is T
    End Function

    Public Overrides ReadOnly Property ContentValue As Object
        Get
            If Content Is Nothing Then
                Return Nothing
            ElseIf Sign = "-" Then
                Return Maths.Negation(Content.Value())
            Else
                Return Content.Value()
            End If
        End Get
    End Property

    Public Sub New(v As br, collation As Collation)
        Content = v
        Sign = ""
        Me.Collation = collation
        FilterClause = Nothing
    End Sub

    Public Sub New(v As br)
        Content = v
        Sign = ""
    End Sub


    Public Sub New(v As br, collation As Collation, ColumnfilterClause As ColumnFilterClause, ColumnUsingClause As UsingClause)
        Content = v
        Sign = ""
        Me.Collation = collation
        Me.FilterClause = ColumnfilterClause
        Me.UsingClause = ColumnUsingClause
    End Sub


    Public Overrides ReadOnly Property ExpressionInterior As Expression
        Get
            Dim v = TryCast(Content, ExpressionValue)
            ' The node unwraps to the inner expression only without using or filter clauses,
            ' because the inner expression does not carry them. The values built on
            ' ExpressionValue (IIF, IF, ...) hold no inner expression and stay as they are.
            If v?.Expression IsNot Nothing And (Me.UsingClause Is Nothing And
                Me.FilterClause Is Nothing) Then
                Return v.Expression.ExpressionInterior
            Else
                Return Me
            End If
        End Get
    End Property

    Public Overrides Function ColumnIdentifier() As IdentifierValue
        If (Me.Sign = String.Empty AndAlso
            TypeOf Content Is IdentifierValue) And
            Me.FilterClause Is Nothing Then
            Dim c = DirectCast(Content, IdentifierValue)
            If Not c.IsVariable Then Return c
        End If
        Return Nothing
    End Function

    Private Function Column() As Column
        Return Me.ColumnIdentifier?.Column()
    End Function

    Public Function ExpresionEnVariable(config As Config) As IExpression
        If config.SqlVariables IsNot Nothing AndAlso TypeOf Content Is ColumnName Then
            Return Content.VariableEn(config)?.Expression
        End If
        Return Nothing
    End Function

    Public Overrides Function ExpressionCode(config As Config) As String
        Dim sCollate As String = If(Collation Is Nothing, "", " " & Collation.Code(config).SQL)
        If config.IsSql Then
            If {"-", "~"}.Contains(Me.Sign) Then
                Return Me.Sign + CStr(Content.Code(config)) + sCollate
            Else
                Return CStr(Content.Code(config)) + sCollate
            End If
        Else
            Dim code As String = Content.Code(config) & sCollate
            If FilterClause IsNot Nothing And Not config.DevelopExpression Then
                code = $"{code} {FilterClause.Code(config)}"
                If TypeOf Content Is ExpressionValue AndAlso Content.IsUnary Then
                    code = code.Entreparentesis
                End If
            End If
            If {"-", "~"}.Contains(Me.Sign) Then code = Me.Sign + code
            If (Me.UsingClause IsNot Nothing) Then
                code = StringUtils.Format("({0}) {1}", code, CStr(Me.UsingClause.Code(config)))
            End If
            Return code
        End If
    End Function

    Public Overrides Function EsConstante() As Boolean
        If Not Me Is ExpressionInterior Then Return ExpressionInterior.EsConstante()
        Return Content.EsConstante
    End Function

    Public Overrides Function IntraIndicadores() As IEnumerable(Of Expression)

        If Me.EsIndicador Then
            Return New Expression() {Me}
        ElseIf Me.Column IsNot Nothing Then
            Return Me.Column.Expression.IntraIndicadores
        Else
            Return MyBase.IntraIndicadores
        End If
    End Function

    Public Overrides Function EsIndicador() As Boolean
        If _EsIndicador Is Nothing Then

            If Me.ContainsOverFunction() Then
                _EsIndicador = False
            ElseIf Me.TieneDescendientes(Of ToDateValue) Then
                _EsIndicador = False
            ElseIf Me.Column IsNot Nothing AndAlso Me.Column.TieneDescendientes(Of ColumnFilterClause) Then
                _EsIndicador = False
            ElseIf Content.IsAggregate Then
                _EsIndicador = True
            ElseIf Me.Column IsNot Nothing _
                    AndAlso Me.Column.Expression.EsIndicador Then
                _EsIndicador = Not Me.ColumnIdentifier().Column.TieneDescendientes(Of ForEachClause)

            ElseIf Me.TieneDescendientes(Of ColumnFilterClause) Then
                Dim listaHijosNoConstantes As List(Of Expression) = Me.Subexpresiones.Where(Function(e) Not e.EsConstante()).ToList
                _EsIndicador = listaHijosNoConstantes.Count = 1 AndAlso listaHijosNoConstantes.Single.EsIndicador
            Else
                _EsIndicador = MyBase.EsIndicador
            End If
        End If
        Return _EsIndicador
    End Function

    Public Overrides Function Campos() As IEnumerable(Of ITableColumn)
        Dim Columnas As List(Of ITableColumn) = MyBase.Campos().ToList()
        If Me.Content.Campo IsNot Nothing Then
            Columnas.Add(Me.Content.Campo)
        End If

        If Me.Column() IsNot Nothing Then
            Columnas.AddRange(Me.Column().Campos)
        End If

        Columnas.AddRange(From t In TablasAdicionales Select TableColumn.Create(t))
        If Me.Content.WindowArgument Is Nothing Then
            Return Columnas
        Else
            Columnas.AddRange(Me.Content.WindowArgument.Campos)
            Return Columnas
        End If
    End Function

    Public Function TablasAdicionales() As IEnumerable(Of ITable)
        Dim lista As New List(Of ITable)
        Dim n As ScriptNode = Me
        While n IsNot Nothing
            If TypeOf n Is ExpressionUnary Then
                Dim u = DirectCast(n, ExpressionUnary)
                If Not u.UsingClause Is Nothing Then
                    lista.AddRange(u.UsingClause.Tables)
                End If
            End If
            n = n.Padre
        End While
        Return lista
    End Function

    Friend Overrides ReadOnly Property WindowArgument As WindowArgument
        Get
            If Me.Content.IsAggregate Then
                Return Me.Content.WindowArgument
            End If
            Return MyBase.WindowArgument
        End Get
    End Property

    Friend Overrides Function Evaluate(config As Config)
        If Content Is Nothing Then Return Undefined.Value
        Dim value = Content.Evaluate(config)
        If Sign = "-" Then
            Return Maths.Negation(value)
        Else
            Return value
        End If
    End Function

    Public Overrides ReadOnly Property IsAggregate As Boolean
        Get
            Return Content.IsAggregate
        End Get
    End Property

    Public Overrides Function IsResultAggregable() As Boolean
        Return Content.IsResultAggregable()
    End Function

    Friend Overrides Iterator Function Subexpresiones() As IEnumerable(Of Expression)
        For Each e In Content.Subexpresiones
            Yield e.ExpressionInterior
        Next
        If FilterClause?.PredicateList IsNot Nothing Then
            For Each e In FilterClause.PredicateList.Subexpresiones
                Yield e.ExpressionInterior
            Next
        End If
    End Function

End Class
