' Helpers that measure a regex Match and split the searched text around it.
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports Sydadex.Sql

Public Module ExtensionesDeRegularExpression

    <Extension> Public Function Length(match As Match) As Integer
        ' Group 0 is the whole match, so this is the matched text length.
        Return match.Groups(0).Length
    End Function

    <Extension> Public Function TextBeforeMatch(match As Match, text As String) As String
        If match Is Nothing Then
            Return text
        End If
        If match.Index = 0 Then Return String.Empty
        Return text.Left(match.Index - 1)
    End Function

    <Extension> Public Function TextAfterMatch(match As Match, text As String) As String
        ' A null match gives Nothing here, while TextBeforeMatch returns the whole text. For
        ' "abc=def" with "=" at index 3, the text after is "def".
        If match Is Nothing Then Return Nothing
        Return text.Substring(match.Index + match.Length)
    End Function

End Module
