' Serializable list of values for a business item, holding one formatted LovItem for each of its
' values.
Imports Sydadex.Sql
Imports System.Runtime.CompilerServices

<SDL("LIST OF VALUES")>
Public Class ListOfValues
    Public Property Name As String
    Public Property Items As List(Of LovItem)

    Sub New()
    End Sub

    Sub New(bi As CommonBusinessItem)
        Me.Name = bi.Name
        ' Items stays Nothing for anything that is not a dimension with a list of values.
        If bi.EsDimension AndAlso bi.HasListOfValue Then
            Items = bi.ListOfValues.Select(Function(value) New LovItem(bi, value)).ToList
        End If

    End Sub

End Class
