' The COMBINE of WITH items as one generated statement: SelectStm.SentenciaGenerada takes the
' combine's items as the WITH list of the statement and its join of them as the body.

Friend Enum UnionType
    [DISTINCT]
    ALL
End Enum

''' <summary>
''' The body of a combine: the joined select over its items, which are listed in SelectList.
''' </summary>
Friend Class SentenciaUnion
    Implements ISql

    Private ReadOnly Combine As CombineStm
    Public Property Nombre As String Implements ISql.Nombre
    Public ReadOnly Property SelectList As New List(Of SentenciaSQL)

    Sub New(combine As CombineStm, items As IEnumerable(Of SentenciaSQL))
        Me.Combine = combine
        SelectList.AddRange(items)
    End Sub

    Public Function SQL(config As Config) As String Implements ISql.SQL
        Return Combine.SentenciaQuery(config).SQL(config)
    End Function

    Public Function EsSelect() As Boolean Implements ISql.EsSelect
        Return True
    End Function
End Class

Partial Friend Class CombineStm

    Public ReadOnly Property UnionType As UnionType
        Get
            Return If(CombineJoinType = CombineJoinType.UnionAll, UnionType.ALL, UnionType.DISTINCT)
        End Get
    End Property

    ''' <summary>
    ''' The combined WITH items.
    ''' </summary>
    Friend ReadOnly Property CombinedItems As IEnumerable(Of WithItem)
        Get
            Return WithList.Items
        End Get
    End Property

    ''' <summary>
    ''' The selects of the combined items.
    ''' </summary>
    Public ReadOnly Property SelectItems As IEnumerable(Of SelectStm)
        Get
            Return WithList.Items.Select(Function(w) w.UnionStatement?.SelectStatement).SkipNulls.ToList
        End Get
    End Property

End Class

Partial Class SelectStm

    ''' <summary>
    ''' The statement of a select over a combine: each combined item is a WITH item, and the body
    ''' joins them.
    ''' </summary>
    Friend Function SentenciaGenerada(selectStm As SelectStm, isAll As Boolean, config As Config) As SentenciaSQL
        Dim combine = CType(selectStm.CustomSelect, CombineStm)
        Dim items = combine.CombinedItems.Select(Function(w) New SentenciaSQL(w.Nombre, w.UnionStatement.SentenciaSQL(config))).ToList
        Return New SentenciaSQL(New SentenciaUnion(combine, items))
    End Function

End Class
