' Extension methods on the Languages enum: one tests for the default member, one maps the
' installed UI culture to a member, others map a member to its code or culture, and one builds a
' word set from per-language text resources.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<Extension>
Public Module ExtensionesDeLanguages

    <Extension()>
    Public Function IsDefaultLanguage(lang As Languages) As Boolean
        Return lang = Languages.SystemLanguage
    End Function

    <Extension()>
    Public Function ConcreteSystemLanguage(lang As Languages) As Languages
        ' The lang argument is not used; the result depends only on the two-letter name of the
        ' installed UI culture, with SystemLanguage passed to ToEnum.
        Return Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName.ToEnum(Of Languages)(Languages.SystemLanguage)
    End Function

    <Extension()>
    Public Function ToCultureInfo(lang As Languages) As Globalization.CultureInfo
        ' The culture name comes from the member's CodeAttribute, so a member whose code is not a
        ' known culture name makes GetCultureInfo throw CultureNotFoundException.
        Return Globalization.CultureInfo.GetCultureInfo(lang.CodeAttribute)
    End Function

    <Extension()>
    Public Function TwoLetterISOLanguageName(lang As Languages) As String

        Return lang.CodeAttribute
    End Function

    <Extension>
    Public Function Lemario(language As Languages) As HashSet(Of String)

        Dim result = New HashSet(Of String)
        Dim scowl As String = Nothing
        ' Only Catalan and Spanish have a resource; any other member leaves scowl as Nothing and
        ' returns an empty set.
        If language = Languages.Catalan Then
            scowl = CommonResources.LemarioCA
        ElseIf language = Languages.Spanish Then
            scowl = CommonResources.LemarioES
        End If

        If scowl IsNot Nothing Then
            For Each word In scowl.Lines
                ' Duplicate lines in the resource collapse to a single entry.
                If Not result.Contains(word) Then
                    result.Add(word)
                End If

            Next
        End If

        Return result

    End Function

    <Extension()>
    Public Function IsUITranslationAvailable(lang As Languages) As Boolean
        Return lang.GetEnumAttribute(Of UITranslationAvailableAttribute) IsNot Nothing
    End Function

End Module
