''' <summary>
''' Groups the catalog's joins by their first table for lookup in JoinsStartingIn; joins with no
''' Table1 are skipped, and an unknown table gets an empty array.
''' </summary>
Public Class JoinDicionary
    Inherits Dictionary(Of ITable, List(Of IJoin))

    Public Sub New(cat As ICatalog)
        For Each j In cat.Joins.EmptyIfNull
            Dim t1 = j.Table1()
            If t1 IsNot Nothing Then
                If ContainsKey(t1) = False Then
                    Me.Add(t1, New List(Of IJoin))
                End If

                Me(t1).Add(j)
            End If
        Next
    End Sub

    Public Function JoinsStartingIn(t As ITable) As IEnumerable(Of IJoin)
        If ContainsKey(t) Then
            Return Me(t)
        End If
        Return New IJoin() {}
    End Function
End Class
