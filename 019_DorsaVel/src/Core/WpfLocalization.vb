Imports System.Globalization
Imports System.Windows.Markup

Namespace WpfLocalization

    ''' <summary>Applies the configured interface language to the literals and to the open windows.</summary>
    Public NotInheritable Class LocalizationManager
        Private Sub New()
        End Sub

        ''' <summary>
        ''' After a language change: the literals and new threads take the configured culture, and the open windows their
        ''' language (texts read from the literals are the new ones in every window opened from now on).
        ''' </summary>
        Public Shared Sub UpdateValues()
            Dim culture As CultureInfo = Config.Common.CultureInfo
            ValmeZo.Language.Literals.Culture = culture
            CultureInfo.DefaultThreadCurrentUICulture = culture
            If Application.Current Is Nothing Then Return
            For Each w As Window In Application.Current.Windows
                w.Language = XmlLanguage.GetLanguage(culture.IetfLanguageTag)
            Next
        End Sub
    End Class

End Namespace
