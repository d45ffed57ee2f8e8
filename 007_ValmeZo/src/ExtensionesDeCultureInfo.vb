' Extension methods on CultureInfo that restore accents on words using the word list (Lemario) of
' the culture's language. DicPalabrasAcentuadas builds, for each culture name, a map from
' unaccented form to accented word. It caches that map in a module-wide dictionary, which
' AcentuarSiToca then reads.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeCultureInfo
    Private _DicPalabrasAcentuadas As New StringDictionary(Of StringDictionary(Of String))

    <Extension> Public Function DicPalabrasAcentuadas(language As CultureInfo) As StringDictionary(Of String)
        Dim languageKey = language.Name

        If Not _DicPalabrasAcentuadas.ContainsKey(languageKey) Then
            Dim dic = New StringDictionary(Of String)
            Dim lemario = ExtensionesDeCultureInfo.Lemario(language)
            For Each palabra In lemario
                Dim palabraSinAcentos = palabra.SoloLetrasSinAcentos
                ' An unaccented form that is itself a listed word is left out, so esta is not
                ' turned into está when both words are listed. On duplicates, the first accented
                ' word wins.
                If Not lemario.Contains(palabraSinAcentos) And Not dic.ContainsKey(palabraSinAcentos) Then
                    dic.Add(palabraSinAcentos, palabra)
                End If
            Next
            _DicPalabrasAcentuadas.Add(languageKey, dic)
        End If

        Return _DicPalabrasAcentuadas(languageKey)
    End Function

    <Extension> Public Function Language(culture As CultureInfo) As Languages
        ' An unknown two-letter code falls back to Spanish.
        Return culture.TwoLetterISOLanguageName.ToEnum(Of Languages)(Languages.Spanish)
    End Function

    <Extension> Public Function Lemario(culture As CultureInfo) As HashSet(Of String)
        Return culture.Language.Lemario
    End Function

    '#004833
    <Extension> Public Function AcentuarSiToca(language As CultureInfo, palabra As String) As String
        Dim dic As StringDictionary(Of String) = DicPalabrasAcentuadas(language)
        ' Words not found in the map come back unchanged.
        If palabra.IsNullOrEmpty OrElse Not dic.ContainsKey(palabra) Then Return palabra
        Return dic(palabra)
    End Function

    <Extension> Public Function NeutralCultureInfo(cultureInfo As CultureInfo) As CultureInfo
        ' For example, es-ES becomes es.
        If Not cultureInfo.IsNeutralCulture Then Return System.Globalization.CultureInfo.GetCultureInfo(cultureInfo.TwoLetterISOLanguageName)
        Return cultureInfo
    End Function

End Module
