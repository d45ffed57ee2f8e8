' Splits a fenced-block regex match into the parts the transformers dispatch on.
Imports System.Text.RegularExpressions

Public Class MarkdownCode
    Public ReadOnly Property Language As String
    Public ReadOnly Property Content As String
    Public ReadOnly Property AllContent As String
    Public ReadOnly Property AllContentAndTicks As String

    Public Sub New(match As Match)
        Me._AllContentAndTicks = match.Groups(0).ToString
        Me._AllContent = match.Groups(1).ToString
        Dim lines = Me.AllContent.Lines
        ' Language is the first line of the inner text with all whitespace removed, and Content
        ' joins the lines after it.
        Me._Language = lines.First.TrimAllWhitespace
        Me._Content = lines.Skip(1).JoinLines
    End Sub
End Class
