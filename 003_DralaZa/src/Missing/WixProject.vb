Imports System.IO
Imports System.Xml.Linq

' Declared nowhere in the first commit: the partial of 012 WixProject.vb that reads the project's version. WixProject
' wraps a WiX source (.wxs), such as CreateMsiAction writes (Missing/ReleaseMsi.vb): its Product element carries the
' version.
Partial Public Class WixProject

    ''' <summary>The Version attribute of the .wxs file's Product element (WiX 3: Wix/Product; WiX 4: Wix/Package).</summary>
    Public Function Version() As Version
        Dim root = XDocument.Load(FileInfo.FullName).Root
        Dim product = root?.Elements.FirstOrDefault(Function(e) e.Name.LocalName = "Product" OrElse e.Name.LocalName = "Package")
        Dim text = product?.Attribute("Version")?.Value
        If String.IsNullOrEmpty(text) Then Throw New InvalidDataException($"{FileInfo.FullName}: no Product Version")
        Return System.Version.Parse(text)
    End Function

End Class
