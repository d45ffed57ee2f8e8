' Checks that ErrorCatalog reads each error code's title, description and SQL examples from
' embedded texts per language, falls back to Spanish, covers every ErrorCodes field in both
' languages, and feeds CodedException messages.
Imports System.Globalization
Imports Sydadex.Sql

Public Class ErrorCatalogTests

    <Fact>
    Public Sub GetInfo_ReadsTheEmbeddedTextOfEachLanguage()
        Dim es = ErrorCatalog.GetInfo(ErrorCodes.TableNotFound, New CultureInfo("es-ES"))
        Dim en = ErrorCatalog.GetInfo(ErrorCodes.TableNotFound, New CultureInfo("en-US"))
        Assert.Equal("Tabla no encontrada", es.Title)
        Assert.Equal("Table not found", en.Title)
        Assert.Equal("The table does not exist in the catalog: {0}", en.Description)
    End Sub

    <Fact>
    Public Sub GetInfo_FallsBackToSpanishForALanguageWithNoTexts()
        Dim info = ErrorCatalog.GetInfo(ErrorCodes.BadPassword, New CultureInfo("de-DE"))
        Assert.Equal("Contraseña incorrecta", info.Title)
    End Sub

    <Fact>
    Public Sub Catalogue_HoldsEveryErrorCodeWithItsSqlExamples()
        ' Every field of ErrorCodes is read as its string code; both language catalogues must hold
        ' exactly these codes, compared after sorting.
        Dim codes = GetType(ErrorCodes).GetFields().Select(Function(f) CStr(f.GetValue(Nothing))).ToList
        For Each language In {"es", "en"}
            Dim infos = ErrorCatalog.AllInfos(language).Select(Function(i) i.Code).ToList
            Assert.Equal(String.Join(",", codes.OrderBy(Function(c) c)), String.Join(",", infos.OrderBy(Function(c) c)))
        Next
        Dim example = Assert.Single(ErrorCatalog.GetInfo(ErrorCodes.ReservedWordAsColumnAlias, New CultureInfo("es")).Examples)
        Assert.Equal("SELECT a AS [from] FROM t;", example)
    End Sub

    <Fact>
    Public Sub CodedException_FillsTheCatalogueTemplateWithItsArguments()
        Dim previous = CultureInfo.CurrentUICulture
        Try
            ' The message is built in the current UI culture, so it is pinned to English here and
            ' restored in Finally to keep other tests unaffected.
            CultureInfo.CurrentUICulture = New CultureInfo("en-US")
            Dim ex As New CodedException(ErrorCodes.ColumnError, "amount")
            ' Title and filled description are joined: the argument replaces the template's
            ' placeholder.
            Assert.Equal("Column error. There is an error in the column 'amount'.", ex.Message)
        Finally
            CultureInfo.CurrentUICulture = previous
        End Try
    End Sub

End Class
