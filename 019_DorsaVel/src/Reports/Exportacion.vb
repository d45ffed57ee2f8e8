Imports System.IO
Imports ValmeZo
Imports DevExpress.Xpf.Printing

''' <summary>The formats a panel or a sheet is exported to (ExcelFast: the grid's own quick Excel export).</summary>
Public Enum ExportTypes
    Pdf
    RichText
    Csv
    Html
    Xlsx
    Png
    Xps
    ExcelFast
End Enum

''' <summary>
''' An element that exports some formats itself (BellaLin's report disposition: a sheet of several
''' panels); the others go through its printable document.
''' </summary>
Public Interface IPrintableWithCustomExport
    Function IsCustomPrintableForType(exportType As ExportTypes) As Boolean
    Sub CustomExport(exportType As ExportTypes, file As FileInfo)
End Interface

''' <summary>
''' Export and print of panels and sheets: the printable document of an element written to a
''' temporary file of the chosen format, opened if asked.
''' </summary>
Public Module Exportacion

    Public Function ExtensionOf(type As ExportTypes) As FileExtensions
        Select Case type
            Case ExportTypes.Pdf : Return FileExtensions.pdf
            Case ExportTypes.RichText : Return FileExtensions.rtf
            Case ExportTypes.Csv : Return FileExtensions.csv
            Case ExportTypes.Html : Return FileExtensions.html
            Case ExportTypes.Png : Return FileExtensions.png
            Case ExportTypes.Xps : Return FileExtensions.xps
            Case Else : Return FileExtensions.xlsx
        End Select
    End Function

    ''' <summary>
    ''' Exports the element to a new temporary file named after the document (the element's own
    ''' export when it has one for that format) and returns the file; open starts it.
    ''' </summary>
    Public Function Exportar(element As FrameworkElement, type As ExportTypes, name As String, open As Boolean) As FileInfo
        If element Is Nothing Then Return Nothing
        Dim file = TempDirectory.GetTempFile(ExtensionOf(type))
        If Not String.IsNullOrWhiteSpace(name) Then
            Dim safe = String.Concat(name.Split(Path.GetInvalidFileNameChars()))
            If safe.Length > 0 Then file = New FileInfo(Path.Combine(file.DirectoryName, Path.GetFileNameWithoutExtension(file.Name) & "_" & safe & file.Extension))
        End If
        Dim custom = TryCast(element, IPrintableWithCustomExport)
        If custom IsNot Nothing AndAlso custom.IsCustomPrintableForType(type) Then
            custom.CustomExport(type, file)
        Else
            Exportar(CrearDocumentoExportar(element, name), type, file)
        End If
        If open AndAlso file.ExistsNow Then file.Start()
        Return file
    End Function

    Public Sub Exportar(link As LinkBase, type As ExportTypes, file As FileInfo)
        Select Case type
            Case ExportTypes.Pdf : link.ExportToPdf(file.FullName)
            Case ExportTypes.RichText : link.ExportToRtf(file.FullName)
            Case ExportTypes.Csv : link.ExportToCsv(file.FullName)
            Case ExportTypes.Html : link.ExportToHtml(file.FullName)
            Case ExportTypes.Png : link.ExportToImage(file.FullName)
            Case ExportTypes.Xps : link.ExportToXps(file.FullName)
            Case Else : link.ExportToXlsx(file.FullName)
        End Select
    End Sub

    ''' <summary>The printable document of an element, titled with the document name.</summary>
    Public Function CrearDocumentoExportar(element As FrameworkElement, name As String) As LinkBase
        Return New PrintableControlLink(element) With {.DocumentName = name}
    End Function

    Public Sub Imprimir(element As FrameworkElement, name As String)
        If element Is Nothing Then Return
        PrintHelper.ShowPrintPreviewDialog(Window.GetWindow(element), CrearDocumentoExportar(element, name))
    End Sub

End Module
