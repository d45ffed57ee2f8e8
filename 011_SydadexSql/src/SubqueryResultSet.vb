''' <summary>
''' Wraps a subquery node as a row source, rendered as indented code in parentheses with the default
''' alias "a". When the subquery is a UnionStatement, its SelectStatement is materialized directly.
''' Any other subquery uses the base SELECT * wrapping.
''' </summary>
Friend Class SubqueryResultSet
    Inherits ResultSet
    Friend ReadOnly Subquery As ScriptNode
    Public Sub New(subquery As ScriptNode)
        MyBase.New()
        Me.Subquery = subquery
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Return Parenthesis(Subquery.Code(config))
    End Function
#Region "UnionMaterializables"
    Public Overrides ReadOnly Property DefaultTableAlias As String
        Get
            Return "a"
        End Get
    End Property

    Friend Overrides Function SentenciaMaterializable() As SelectStm
        If TypeOf Me.Subquery Is UnionStatement Then
            Return Me.Subquery.Cast(Of UnionStatement).SelectStatement
        End If
        Return MyBase.SentenciaMaterializable()
    End Function
#End Region
End Class
