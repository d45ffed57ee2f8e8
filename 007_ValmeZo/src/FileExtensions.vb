' Enumerates the file kinds the program knows. Each kind is tagged with an ExtensionDescription
' that holds a label and one or more wildcard patterns separated by "|". When the attribute is
' built, it splits that list, keeps the first pattern as the kind's main one and composes a
' file-dialog filter string from the label and all the patterns. Grouping entries such as
' EtlFiles, PadFiles and ImageFiles repeat the patterns of several single kinds.
#Region "Imports"

Imports System.Web
Imports ValmeZo.Language

#End Region

Public Enum FileExtensions

    <ExtensionDescription(GetType(Literals), NameOf(Literals.SqlFiles), "*.sql")>
    sql

    <ExtensionDescription(GetType(Literals), NameOf(Literals.TmpFiles), "*.tmp")>
    tmp

    ''' <summary>
    ''' A grouping entry whose filter covers seven patterns at once, so one dialog choice shows all
    ''' of them.
    ''' </summary>
    <ExtensionDescription(GetType(Literals), NameOf(Literals.EtlFiles), "*.sql|*.cxml|*.metadata|*.job|*.md|*.api|*.txt")>
    EtlFiles

    <ExtensionDescription("Markpad", "*.md|*.scss|*.css|*.js|*.json|*.html|*.htm|*.txt")>
    PadFiles

    <ExtensionDescription(GetType(Literals), NameOf(Literals.ExecutableFiles), "*.exe")>
    exe

    <ExtensionDescription("HTML", "*.html|*.htm")>
    html

    <ExtensionDescription(GetType(Literals), NameOf(Literals.Action), "*.action.sql")>
    action

    <ExtensionDescription("Markdown", "*.md|*.markdown")>
    md

    <ExtensionDescription("PDF", "*.pdf")>
    pdf

    <ExtensionDescription("Parquet", "*.parquet")>
    parquet

    <ExtensionDescription(GetType(Literals), NameOf(Literals.SydadexEtlProject), "*.etlproj")>
    etlproj

    <ExtensionDescription(GetType(Literals), NameOf(Literals.Configuration), "*.config")>
    config

    <ExtensionDescription(GetType(Literals), NameOf(Literals.TextFile), "*.txt|*.csv")>
    txt

    <ExtensionDescription(GetType(Literals), NameOf(Literals.Catalog), "*.metadata")>
    metadata

    <ExtensionDescription(GetType(Literals), NameOf(Literals.Report), "*.rep")>
    rep

    <ExtensionDescription(GetType(Literals), NameOf(Literals.WebReport), "*.report")>
    WebReport

    <ExtensionDescription("CSHTML", "*.cshtml")>
    cshtml

    <ExtensionDescription("XML", "*.xml")>
    xml

    <ExtensionDescription("JSON", "*.json")>
    json

    <ExtensionDescription(GetType(Literals), NameOf(Literals.UserData), "*.userdata")>
    userdata

    <ExtensionDescription(GetType(Literals), NameOf(Literals.RtfFormat), "*.rtf")>
    rtf

    <ExtensionDescription(GetType(Literals), NameOf(Literals.PngImage), "*.png")>
    png

    <ExtensionDescription(GetType(Literals), NameOf(Literals.JpegImage), "*.jpeg|*.jpg|*.jpe")>
    jpeg

    <ExtensionDescription(GetType(Literals), NameOf(Literals.BmpImage), "*.bmp")>
    bmp

    <ExtensionDescription(GetType(Literals), "Imagen GIF", "*.gif")>
    gif

    <ExtensionDescription(GetType(Literals), NameOf(Literals.TIFFImage), "*.tiff|*.tif")>
    tiff

    <ExtensionDescription(GetType(Literals), NameOf(Literals.EmfImage), "*.emf")>
    emf

    ''' <summary>
    ''' Repeats the patterns of png, jpeg, bmp, tiff and emf, so a new image kind shows under this
    ''' filter only if its pattern is also added here.
    ''' </summary>
    <ExtensionDescription(GetType(Literals), NameOf(Literals.ImageFiles), "*.png|*.jpeg|*.jpg|*.jpe|*.bmp|*.tiff|*.tif|*.emf")>
    ImageFiles

    <ExtensionDescription(GetType(Literals), NameOf(Literals.Job), "*.job")>
    job

    <ExtensionDescription("SCSS", "*.scss")>
    scss

    <ExtensionDescription("Hoja de estilo CSS", "*.css")>
    css

    <ExtensionDescription("Zip", "*.zip|*.zipx")>
    zip

    <ExtensionDescription("Backup", "*.bak")>
    bak

    <ExtensionDescription("Microsoft Excel", "*.xlsx")>
    xlsx

    <ExtensionDescription(GetType(Literals), NameOf(Literals.CsvFiles), "*.csv")>
    csv

    <ExtensionDescription("ShapeFiles", "*.shp")>
    shp

    <ExtensionDescription(GetType(Literals), NameOf(Literals.XpsFiles), "*.xps")>
    xps

    <ExtensionDescription(GetType(Literals), NameOf(Literals.TestsResults), "*.trx")>
    trx

    <ExtensionDescription(GetType(Literals), NameOf(Literals.PrintableReport), "*.prn")>
    prn

    <ExtensionDescription("Nuget Package", "*.nupkg")>
    nupkg

    <ExtensionDescription("TypeScript", "*.ts")>
    ts

    <ExtensionDescription("C#", "*.cs")>
    cs

    <ExtensionDescription("Visual Basic", "*.vb")>
    vb

    <ExtensionDescription("Command", "*.cmd")>
    cmd

    <ExtensionDescription(GetType(Literals), NameOf(Literals.BatchFiles), "*.bat")>
    bat

    <ExtensionDescription("JavaScript", "*.js")>
    js

    <ExtensionDescription(GetType(Literals), NameOf(Literals.IconFiles), "*.ico")>
    ico

    <ExtensionDescription("Displays", "*.display")>
    display

    <ExtensionDescription("Api service", "*.api")>
    api

    <ExtensionDescription("DuckDB", "*.duckdb")>
    duckdb

    ''' <summary>
    ''' Matches every file through the "*.*" pattern.
    ''' </summary>
    <ExtensionDescription(GetType(Literals), NameOf(Literals.All), "*.*")>
    all

    Unknown

    ''' <summary>A folder, not a file (picking a directory); like Unknown it has no label or pattern.</summary>
    Directory

End Enum

''' <summary>
''' A description attribute that also turns a "|"-separated pattern list into its trimmed parts, a
''' main pattern and a dialog filter string.
''' </summary>
Public Class ExtensionDescription
    Inherits DescriptionAttribute
    Public Sub New(description As String, extension As String)
        MyBase.New(description)
        ' Split runs once here, but Select is deferred, so the trimming is redone on every
        ' enumeration of Extensiones.
        Extensiones = extension.Split("|").Select(Function(s) s.Trim)
        ' The first listed pattern becomes the main one, for example "*.jpeg" for
        ' "*.jpeg|*.jpg|*.jpe". An empty pattern text still yields one empty entry, so First does
        ' not fail here.
        Pattern = Extensiones.First

        Dim extensionStr = String.Join(", ", Extensiones)
        Dim filterStr = String.Join(";", Extensiones)
        ' Builds the dialog filter format "label (patterns)|patterns": "HTML" with "*.html|*.htm"
        ' yields "HTML (*.html, *.htm)|*.html;*.htm".
        ToFilter = $"{description} ({extensionStr})|{filterStr}"

        ' Every pattern must start with "*.", and an empty one fails too. The check runs after
        ' Pattern and ToFilter are set, so a bad entry throws only when the attribute is
        ' instantiated, for example when it is read through reflection.
        For Each ext In Extensiones
            If Not ext.StartsWith("*.") Then
                Throw New SydadexException($"Extensión {description} mal definida")
            End If
        Next
    End Sub

    Public Property Pattern As String

    ''' <summary>
    ''' Friend, so only this assembly reads the trimmed pattern list.
    ''' </summary>
    Friend ReadOnly Extensiones As IEnumerable(Of String)
    Public Property ToFilter As String
End Class
