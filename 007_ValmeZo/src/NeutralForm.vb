' Turns values into culture-independent text. One method writes JavaScript literals, another
' formats values for display or storage.
Imports System.Globalization
Imports Sydadex.Sql


Public MustInherit Class NeutralForm
    Implements IStatic

    Public Shared Function SerializeForJavascript(obj As Object) As String

        If obj.GetType.IsEnumerableType() Then

            Return CType(obj, IEnumerable).Cast(Of Object).
                Select(Function(item) SerializeForJavascript(item)).JoinComma().AddBrackets()

        ElseIf TypeOf obj Is String Then

            ' Strings are quoted as-is, without escaping.
            Return $"'{obj}'"

        ElseIf obj.GetType.IsNumericType() Then

            Return ToNeutralForm(obj)

        End If

        ' Types that are not lists, strings or numbers give Nothing.
        Return Nothing

    End Function

    Public Shared Function FormatNeutral(valor As Object, Optional culture As CultureInfo = Nothing) As String

        If valor Is Nothing Or valor Is DBNull.Value Then

            Return ""

        ElseIf valor.GetType.IsNumericType() Then

            ' Numbers go through Double. With the default invariant culture, 1.5 becomes "1.5"
            ' whatever the thread culture is.
            If culture Is Nothing Then culture = CultureInfo.InvariantCulture

            Return CDbl(valor).ToString(culture)

        ElseIf TypeOf valor Is Date Then

            Return CDate(valor).Iso8601()

        ElseIf Not valor Is Undefined.Value Then

            Return valor.ToString

        Else

            ' Only Undefined.Value reaches this branch.
            Return String.Empty

        End If

    End Function

    Public Shared Function ToNeutralForm(obj As Object) As String
        Return Sydadex.Sql.Language.ToNeutralForm(obj)
    End Function

End Class
