' Holds one markdown image link, ![text](url), taken from a regex match along with the line it
' sits on, and classifies it as a display link or a section marker by its URL's file extension and
' its text.
Imports System.Text.RegularExpressions

Public Class MarkdownLink
    Public Const MarkdownImagePattern = "\!\[([^\]]*)\]\(([^\)]*)\)"
    Public Const SectionKeyword = "SECTION"

    Public Property Text As String
    Public Property Url As String
    Public Property LineNumber As Integer
    Friend ReadOnly Match As Match

    Public ReadOnly Property IsDisplay As Boolean
        Get
            Return (Uri?.GetFilename).GetFileExtensionFromFileName = FileExtensions.display
        End Get
    End Property

    Public ReadOnly Property IsSection As Boolean
        Get
            Return IsDisplay AndAlso Text.EsEquivalente(SectionKeyword)
        End Get
    End Property

    Public Sub New(match As Match, fullText As String)
        ' The line number is the line count of the text before the match.
        Me.New(match, match.TextBeforeMatch(fullText).LinesCount)
    End Sub

    Public Sub New(match As Match, lineNumber As Integer)
        Me.Text = match.Groups(1).Value
        Me.Url = match.Groups(2).Value
        Me.LineNumber = lineNumber
        Me.Match = match
    End Sub

    Public ReadOnly Property Uri As System.Uri
        Get
            ' An empty Url becomes Nothing, so no Uri is built from it.
            Return Url.NullIfEmpty?.ToUri
        End Get
    End Property

    Public Shared Function GetSingleMarkdownLink(text As String, lineNumber As Integer) As MarkdownLink
        ' SingleOrDefault gives Nothing when there is no match and throws when the text holds more
        ' than one link.
        Dim match = text.MarkdownLinkMatches.SingleOrDefault
        If match Is Nothing Then Return Nothing
        Return New MarkdownLink(match, lineNumber)
    End Function

    Public ReadOnly Property Markdown As String
        Get
            Return $"![{Text}]({Url})"
        End Get
    End Property
End Class
