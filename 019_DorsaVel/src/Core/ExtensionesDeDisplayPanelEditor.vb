Imports System.Runtime.CompilerServices

''' <summary>
''' Display panels of markdown documents: a .display file holds a query of a catalog (DisplaySourceCatalog) that a
''' document shows where an image link names the file (a table; a section when the link's text is SECTION).
''' </summary>
Public Module ExtensionesDeDisplayPanelEditor

    ''' <summary>
    ''' Makes a new display (catalog chosen, query written) and puts its SECTION link in the editor.
    ''' </summary>
    Public Function CreateInsertSectionCommand(editor As IDisplayPanelEditor) As Comando
        Return New Comando(Literals.Section, Sub(o) InsertDisplay(editor, True))
    End Function

    ''' <summary>
    ''' Makes a new display (catalog chosen, query written) and puts its table link in the editor.
    ''' </summary>
    Public Function CreateInsertTableCommand(editor As IDisplayPanelEditor) As Comando
        Return New Comando(Literals.Table, Sub(o) InsertDisplay(editor, False))
    End Function

    Private Sub InsertDisplay(editor As IDisplayPanelEditor, isSection As Boolean)
        Dim opt = editor.CreateDisplayFileOptions()
        Dim def = ChooseCatalog(opt.AvailableCatalogs)
        If def Is Nothing Then Return
        Dim catalog = ReadCatalog(def)
        Dim panel As New Reports.PanelQueryProperties(New Reports.PanelQueryPropertiesOptions(New Query(catalog), catalog, def.Location))
        If Not panel.ShowDialog Then Return
        Dim display As New DisplaySourceCatalog(PanelType.Table) With {.CatalogName = catalog.Name, .Query = panel.Query, .Guid = Guid.NewGuid.ToString}
        Dim name = If(String.IsNullOrWhiteSpace(panel.Query.Name), "display", panel.Query.Name)
        Dim file = opt.RootDirectory.Combine(name, FileExtensions.display)
        Dim n = 1
        Do While file.Exists
            n += 1
            file = opt.RootDirectory.Combine($"{name}{n}", FileExtensions.display)
        Loop
        file.WriteText(display.SydadexSerialize)
        Dim text = If(isSection, MarkdownLink.SectionKeyword, name)
        editor.OnNewDisplayPanelCreated(file, $"![{text}]({file.FileName})")
    End Sub

    Private Function ChooseCatalog(catalogs As IEnumerable(Of ICatalogDefinition)) As ICatalogDefinition
        Dim list = catalogs.EmptyIfNull.ToList
        If list.Count <= 1 Then Return list.FirstOrDefault
        Return Paneles.PanelSeleccionObjeto.SelectSingle(New Paneles.PanelSeleccionObjetoOptions(Of ICatalogDefinition)(list) With {.Title = Literals.Catalog}).Value
    End Function

    Private Function ReadCatalog(def As ICatalogDefinition) As ICommonCatalog
        Return DirectCast(def, ServerFileDefinition).ReadAllText.SydadexDeserialize(Of ICommonCatalog)
    End Function

    ''' <summary>
    ''' Edits the query of a display file (its catalog found by name among the given ones, else through the engine)
    ''' and writes it back when accepted.
    ''' </summary>
    <Extension>
    Public Sub EditDisplayFile(file As FileLocation, engine As EngineContext, catalogs As IEnumerable(Of ICatalogDefinition))
        Dim display = file.SydadexDeserialize(Of DisplaySourceCatalog)()
        Dim def = catalogs.EmptyIfNull.FirstOrDefault(Function(c) c.Name.EsEquivalente(display.CatalogName))
        Dim catalog = If(def IsNot Nothing, ReadCatalog(def), CType(engine?.GetCatalogByName(display.CatalogName), ICommonCatalog))
        If catalog Is Nothing Then Throw New SydadexException(String.Format(Literals.CatalogNotFoundParameterBetweenParentheses, display.CatalogName))
        Dim query = If(display.Query, New Query(catalog))
        Dim panel As New Reports.PanelQueryProperties(New Reports.PanelQueryPropertiesOptions(query, catalog, def?.Location))
        If Not panel.ShowDialog Then Return
        display.Query = panel.Query
        display.CatalogName = catalog.Name
        file.WriteText(display.SydadexSerialize)
    End Sub

    ''' <summary>
    ''' Edits the display file a markdown link names (relative to the options' folder).
    ''' </summary>
    <Extension>
    Public Sub EditDisplay(link As MarkdownLink, options As CreateDisplayFileOptions)
        options.RootDirectory.CombineFile(link.Url).EditDisplayFile(options.Engine, options.AvailableCatalogs)
    End Sub

End Module
