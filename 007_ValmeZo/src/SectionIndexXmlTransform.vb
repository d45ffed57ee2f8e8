' Renders an ul-index element as a Markdown bullet list linking each item of the site directory
' that the element's src, or else the stored path, resolves to.
Imports Sydadex.Sql
Imports System.Xml.Linq

Public Class SectionIndexXmlTransform
    Inherits XmlTransformer

    Private ReadOnly Mono As MonodirectorySiteDirectory
    Private ReadOnly Path As String

    Sub New(mono As MonodirectorySiteDirectory, path As String)
        Me.Mono = mono
        Me.Path = path
    End Sub

    <Description("ul-index")>
    Public Function UlIndex(element As XElement, engine As EngineContext) As String
        Dim src = element?.GetAttribute("src")
        Dim output = New System.Text.StringBuilder
        ' A directory lists its own items, a plain page lists its siblings via its parent, and an
        ' unmatched src yields an empty string.
        Dim remains = GetParent(src)
        ' Mostramos las cosillas en el índice
        For Each item In (remains?.Items).EmptyIfNull
            output.AppendLine($"- [{item.SidebarLabel}]({item.Id})")
        Next
        Return output.ToString
    End Function

    Function GetPage(Optional src As String = Nothing) As MonodirectorySitePage
        ' The first page matching wins.
        src = src.IfIsNull(Me.Path)
        Return Me.Mono.AllPages.FirstOrDefault(Function(p) p.[Is](src))
    End Function

    Function GetParent(src As String) As MonodirectorySiteDirectory
        Dim current = GetPage(src)
        If TypeOf current Is MonodirectorySiteDirectory Then
            Return DirectCast(current, MonodirectorySiteDirectory)
        End If
        Return current?.Parent
    End Function

End Class
