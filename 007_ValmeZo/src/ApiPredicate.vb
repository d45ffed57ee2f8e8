' Holds one filter condition as an expression of the form expression=serialized value. The DataRow
' constructor also makes it postponable, so Match can test rows by comparing a named column with
' the stored value.
Imports Sydadex.Sql

Public Class ApiPredicate
    Public Property Expression As IExpression
    Private _Value As Object
    Public Property Value As Object
        Get
            Return _Value
        End Get
        Set
            _Value = Value
        End Set
    End Property

    Public Property ApiData As ApiData
    Public Property IsPosponible As Boolean

    Friend ReadOnly PostponibleColumnName As String

    Public Sub New()
    End Sub

    Public Sub New(Expr As IExpression)
        Expression = Expr
    End Sub

    Public Sub New(Row As DataRow, Prop As ApiData)
        Me.New(Prop.Expression, Row(Prop.Name))
        Me.ApiData = Prop
        Me.IsPosponible = True
        ' The key column name is the data's name, a space, and the first four characters of the
        ' MD5 of its rendered expression; Match reads this column.
        PostponibleColumnName = $"{Me.ApiData.Name} {Me.ApiData.Expression.RenreVo.MD5.Left(4)}"
    End Sub

    Public Sub New(Expr As IExpression, Value As Object)
        Me.Value = Value
        Me.Expression = $"{Expr.RenreVo}={SydadexConvert.SydadexSerialize(Value)}".ToExpression()
    End Sub

    Public Function Match(dr As DataRow) As Boolean
        If (Not Me.IsPosponible) Or (Me.ApiData Is Nothing) Then Throw New NotExpectedException()
        Return dr(PostponibleColumnName).Equals(Me.Value)
    End Function
End Class
