' Describes how one column is bundled and turns that setting into clause text through RenreVo.
' RenreVo switches on BundleType and reads AggregationFunction only in the function case.
Imports Sydadex.Sql

<SDL("BUNDLE")>
Public Class BundleColumn

    Public Property BundleType As BundleType
    Public Property AggregationFunction As AggregationFunction = AggregationFunction.Sum

    Public Function RenreVo() As String

        Select Case Me.BundleType
            Case Sydadex.Sql.BundleType.NotSet
                ' NotSet yields Nothing, so callers must handle getting no clause.
                Return Nothing

            Case Sydadex.Sql.BundleType.CalculateForEachGroup
                Return "BUNDLE CALCULATE"

            Case Sydadex.Sql.BundleType.AggregationFunction
                ' With the default Sum, the enum name is lowercased, giving "BUNDLE FUNCTION sum".
                Return String.Format("BUNDLE FUNCTION {0}", Me.AggregationFunction.ToString.ToLower()).NoTranslate

            Case Sydadex.Sql.BundleType.ShowOnlyOnceForEachGroup
                Return "BUNDLE NONE"

            Case Sydadex.Sql.BundleType.Hide
                Return "BUNDLE REMOVE"

            ' Any BundleType value not listed above raises NotExpectedException.
            Case Else
                Throw New NotExpectedException

        End Select

    End Function

End Class
