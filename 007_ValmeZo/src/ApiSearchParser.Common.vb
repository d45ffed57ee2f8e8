' Splits a query on "-" and groups the pieces between "and" tokens into search predicates built
' against the given parameters. For "a-eq-1-and-b-gt-2" the groups are ["a","eq","1"] and
' ["b","gt","2"], and invalid predicates are dropped silently.
Imports Sydadex.Sql

Friend MustInherit Class ApiSearchParser
    Implements IStatic

    Private Shared Function Scan(queryString As String) As IEnumerable(Of String)

        Return queryString.Split("-")

    End Function

    Public Shared Iterator Function Parse(q As String, params As IEnumerable(Of ApiSearchParameter)) As IEnumerable(Of ApiSearchPredicate)

        Dim items As New List(Of String)

        For Each item In Scan(q)

            If item.EsEquivalente("and") Then

                Dim predicate = New ApiSearchPredicate(items, params)

                If predicate.IsValid Then

                    Yield predicate

                End If

                items = New List(Of String)

            Else

                items.Add(item)

            End If

        Next

        ' Flushes the group after the last "and", or the whole query when no "and" appears.
        Dim i = New ApiSearchPredicate(items, params)

        If i.IsValid Then

            Yield i

        End If
    End Function

End Class
