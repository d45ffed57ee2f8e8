''' <summary>
''' One ORDER BY entry is either an expression with a sort direction or an "ALL" item made by the
''' parameterless constructor. An ALL item expands to the columns of the enclosing select that no
''' sibling item already resolves to, skipping constant expressions and the column the item sits
''' inside. Column resolves an item to a select column by name or by 1-based position. Code,
''' OrderOverSQL and CodeColumnAlias then choose between the raw expression text, the column alias
''' and the ALL expansion.
''' </summary>
Friend Class OrderItem
    Inherits ScriptNode
    Implements ISydadexOrderItem


    ''' <summary>
    ''' ALL items leave Expression and SortDir as Nothing, so Code and OrderOverSQL test
    ''' IsOrderItemAll before reading them.
    ''' </summary>
    Sub New()
        Me.IsOrderItemAll = True
    End Sub


    Sub New(expr As Expression, Sort As String)
        Me.IsOrderItemAll = False
        Me.Expression = expr
        Me.SortDir = Sort
    End Sub

    Friend ReadOnly Expression As Expression

    Friend ReadOnly SortDir As String

    Friend ReadOnly IsOrderItemAll As Boolean

    Private Function Column() As Column
        Dim columns = Me.SelectStm.Columns

        Dim columna As Column = Nothing

        If Me.IsOrderItemAll Then
            Return Nothing
        End If

        ' A column name is looked up in the select. A constant is read as a 1-based position:
        ' ORDER BY 2 against three columns gives index 1, the second column, while 0 or 4 leave
        ' the result Nothing.
        If Me.Expression.IsColumnName Then
            columna = Me.SelectStm.FindColumn(Me.Expression.ColumnIdentifier.IdentifierName)
        ElseIf Me.Expression.EsConstante Then
            Dim iNumero = CInt(Me.Expression.SQL) - 1
            If iNumero >= 0 And iNumero <= (columns.Count - 1) Then
                columna = columns.ElementAt(iNumero)
            End If
        End If


        Return columna
    End Function

    Property IsDescending As Boolean Implements ISydadexOrderItem.IsDescending
        Get
            ' Any SortDir other than "DESC", compared without regard to case, counts as ascending,
            ' "ASC" included.
            Return Me.SortDir.ToUpperInvariant = "DESC"
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException
        End Set
    End Property

    Private Property ISydadexOrderItem_Expression As IExpression Implements ISydadexOrderItem.Expression
        Get
            Return Me.Expression
        End Get
        Set(value As IExpression)
            Throw New NotImplementedException
        End Set
    End Property

    Private Function Direccion() As String
        If Me.IsDescending Then
            Return " DESC"
        Else
            Return ""
        End If
    End Function

    Function OrderSQL() As String
        Return Me.Column.ColumName.FullName & Me.Direccion
    End Function

    ReadOnly Property IsCatalogQuery As Boolean
        Get
            Return (Me.SelectStm?.IsFromDatabase).ByDefaultFalse
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        If Me.IsOrderItemAll And Not config.IsSql Then
            Return "ALL"

        ElseIf Me.IsOrderItemAll Then
            Return String.Join(",", Me.RestoDeColumnas.Select(Function(col) col.Expression.Code(config)))

        ElseIf Me.IsCatalogQuery Then
            Return Me.CodeColumnAlias(config)
        Else
            Return $"{Me.Expression.Code(config)}{Me.Direccion}"
        End If
    End Function


    Friend Function CodeColumnAlias(config As Config) As SqlString
        If Me.Column Is Nothing Then
            Throw New QueryException("Criterio de ordenación inválido.")
        End If

        Return StringUtils.Format("{0}{1}", Me.Column.AliasName.EncorchetaAliasSiToca(config.Dialect), Me.Direccion)
    End Function


    Function OrderSQLQuerySinIndicadores(config As Config) As String
        Dim dialect = config.ActualDialect
        Return Me.Column.Expression.SQL(dialect) & Me.Direccion
    End Function

    Function OrderOverSQL(config As Config) As String
        If Me.IsOrderItemAll Then
            Dim TopStm = Me.AscendienteTipo(Of TopStm)()

            If Not config.IsSql Then
                Return "ALL"
            ElseIf TopStm IsNot Nothing Then
                Return String.Join(",", Me.RestoDeColumnas.Select(Function(col) col.Alias.EncorchetaSiToca))
            Else
                Return String.Join(",", Me.RestoDeColumnas.Select(Function(col) col.Expression.Code(config)))
            End If
        Else
            Return Me.Expression.Code(config) & Me.Direccion
        End If
    End Function

    Private Iterator Function RestoDeColumnas() As IEnumerable(Of Column)

        ' Sibling items that resolve to a column are collected so the ALL expansion does not
        ' repeat them.
        Dim ordinales = Me.Padre.Nodes.Select(Of OrderItem)(Function(orderItem) orderItem).
            Where(Function(orderItem) orderItem.Column IsNot Nothing).
            Select(Function(orderItem) orderItem.Column).Distinct.ToList

        Dim columna = Me.AscendienteTipo(Of Column)()


        For Each col In Me.SelectStm.Columns
            If col IsNot columna And Not ordinales.Contains(col) And (Not col.EsExpresionConstante) Then
                Yield col
            End If
        Next

    End Function

End Class
