' Pairs a raw value with its display text as formatted by the business item.
Imports Sydadex.Sql

<SDL("LOV ITEM", SerializationModes.OneLineValuesWithDelimiter)>
Public Class LovItem
    Public Property Value() As Object
    Public Property Text() As String

    Sub New()
    End Sub

    Sub New(bi As CommonBusinessItem, value As Object)
        Me.Value = value
        Me.Text = bi.FormatValue(value)
    End Sub

End Class
