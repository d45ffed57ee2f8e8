' Keeps the column properties of RenreVo output: a no-merge flag, a default value expression, tags
' and a bundle. All four are set once in the constructor and are read-only afterwards. Code writes
' the present ones space-separated in a fixed order, so NoMerge with a default rendering 0 gives
' "NO-MERGE DEFAULT-VALUE 0".
Imports System.Collections.Generic

Class ColumnProperties : Inherits ScriptNode
    Public Sub New(ByVal noMerge As Boolean, ByVal defaultValue As Expression, ByVal bundle As Bundle, ByVal tag As Tag)
        Me.NoMerge = noMerge
        Me.DefaultExpression = defaultValue
        Me.Tags = tag
        Me.Bundle = bundle
    End Sub
    Friend Overrides Function Code(ByVal config As Config) As SqlString
        ' Properties exist only in the RenreVo dialect. Every other dialect gets Nothing, so
        ' callers must accept a missing result.
        If config.IsRenreVo Then
            Dim params As New List(Of String)
            If Me.NoMerge Then params.Add("NO-MERGE")
            If Not IsNothing(Me.DefaultExpression) Then params.Add(String.Format("DEFAULT-VALUE {0}", Me.DefaultExpression.Code(config)))
            ' Tags and bundle are trimmed so that their own padding does not add extra spaces
            ' between the joined parts.
            If Not IsNothing(Me.Tags) Then params.Add(Tags.Code(config).Trim)
            If Not IsNothing(Me.Bundle) Then params.Add(Bundle.Code(config).Trim)
            Return params.JoinSpace
        Else
            Return Nothing
        End If
    End Function
    Friend ReadOnly NoMerge As Boolean
    Friend ReadOnly Tags As Tag
    Friend ReadOnly DefaultExpression As Expression
    Friend ReadOnly Bundle As Bundle
End Class
