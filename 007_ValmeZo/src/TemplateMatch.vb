' Wraps a regex match of a ::: or ``` block and splits it into a leading keyword, which picks a
' code template from the engine, and the remaining lines, which become the content. Transform
' renders the block and falls back to the raw text.
Imports System.Text.RegularExpressions
Imports Sydadex.Sql

Public Class TemplateMatch

  Public Sub New(ByVal match As Match,
                 ByVal fullText As String)
    Me.Match = match

    Me.LineNumber = match _
                          .TextBeforeMatch(fullText) _
                          .LinesCount

    Dim tit = match.Groups(2).Value.TrimAllWhitespace

    ' Group 2 holds a ::: body and group 3 a ``` body; only the alternative that matched is
    ' filled.
    If tit.IsNullOrEmpty Then tit = match.Groups(3).Value.TrimAllWhitespace

    Dim lines = tit.Lines

    Me.FirstWord = tit.Lines.First.Split(" ").First

    Me.Content = lines.Skip(1).JoinLines

  End Sub

  Public Const CodeMarkdownPattern As String = "(:::(.*?):::|```(.*?)```)"

  Public Property Match As Match

  Public Property FirstWord As String

  Public Property Content As String

  Public Property LineNumber As Integer

  Public Function GetMarkdown(ByVal engine As EngineContext) As String

    Dim template = engine?.MarkdownOptions _
                         ?.CodeTemplates _
                         ?.GetIfExists(Me.FirstWord)

    ' With no engine, no options or no matching template, the block text is left unchanged.
    Return If(template Is Nothing,
              Me.Match.Value,
              template.GetMarkdown(Me, engine))

  End Function

  Public Shared Function Transform(ByVal match As Match, ByVal fullText As String, ByVal engine As EngineContext) As String

    Try
      Dim templateMatch As New TemplateMatch(match, fullText)
      Return templateMatch.GetMarkdown(engine)
    Catch ex As Exception
      ' Errors become an XML message in place of the block, so the rest of the document still
      ' renders.
      Return ex.XElementMessage.ToXml
    End Try

  End Function

  ReadOnly Property Index As Integer
    Get
      Return Me.Match.Index
    End Get
  End Property

End Class
