' Looks up, replaces and validates translations kept per language. AddOrUpdate uses
' GetTranslationIn to find the entry to replace, and IsCorrectlyTranslated checks an automatic
' translation against a hash supplied by the caller.
Imports Sydadex.Sql
Imports ValmeZo.Translation

Public Module ExtensionesDeTranslation

    <Runtime.CompilerServices.Extension>
    Public Function GetTranslationIn(translations As IEnumerable(Of ITranslation), lang As Languages) As ITranslation
        If translations Is Nothing Then Return Nothing
        ' The first match wins, so when a language appears more than once, the later entries are
        ' never returned.
        Return translations.FirstOrDefault(Function(t) t.Language = lang)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub AddOrUpdate(translations As List(Of ITranslation), translate As ITranslation)
        Dim old = translations.GetTranslationIn(translate.Language)
        If old Is Nothing Then
            translations.Add(translate)
        Else
            ' Inserting before removing keeps the replacement at the old entry's position, with
            ' the old entry shifted one place later until Remove takes it out.
            translations.Insert(translations.IndexOf(old), translate)
            translations.Remove(old)
        End If
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function IsCorrectlyTranslated(translation As ITranslation, hash As String) As Boolean
        If translation Is Nothing Then Return False
        ' Manual translations are accepted as they are, only automatic ones must match the hash,
        ' and a missing translation always fails.
        If Not translation.Automatic Then Return True
        Return translation.Hash = hash
    End Function
End Module
