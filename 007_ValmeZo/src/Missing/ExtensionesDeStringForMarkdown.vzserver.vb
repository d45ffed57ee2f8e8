Imports System.Runtime.CompilerServices
Imports System.Xml.Linq
Imports Sydadex.Sql

Partial Public Module ExtensionesDeStringForMarkdpwn

    ''' <summary>
    ''' The text as an interpolated string ($'...'): each {expression} in it is evaluated.
    ''' </summary>
    <Extension>
    Public Function ToStringInterpolationExpression(text As String) As IExpression
        Return ("$" & text.EmptyIfNull.EntreComilla).ToExpression
    End Function

    ''' <summary>
    ''' Each ::: or ``` block replaced by the text of the code template its first word names
    ''' (MarkdownOptions.CodeTemplates); a block with no template stays as written.
    ''' </summary>
    <Extension>
    Public Function ApplyMarkdownTemplates(content As String, engine As EngineContext) As String
        Return content.RegExReplace(TemplateMatch.CodeMarkdownPattern, Function(m) TemplateMatch.Transform(m, content, engine))
    End Function

    ''' <summary>
    ''' The text split at its "|||" header lines. A CONTAINER header opens a container: the parts
    ''' after it (ITEM headers) are its children, until a bare "|||" ("|||/", "|||\") closes it.
    ''' </summary>
    <Extension>
    Public Function MarkdownParts(content As String) As List(Of MarkdownPart)
        Dim parts As New List(Of MarkdownPart)
        Dim current As New MarkdownPart
        Dim lines As New List(Of String)
        Dim container As ContainerElement = Nothing

        Dim close = Sub()
                        current.Content = lines.JoinLines
                        If current.Header IsNot Nothing OrElse Not String.IsNullOrWhiteSpace(current.Content) Then parts.Add(current)
                        lines.Clear()
                    End Sub

        For Each line In content.EmptyIfNull.Lines
            If Not MarkdownPart.IsValidMarkdownPartHeader(line) Then
                lines.Add(line)
                Continue For
            End If
            close()
            current = New MarkdownPart With {.Header = line}
            If current.IsContainer Then
                container = current.ContainerElement
            ElseIf current.Elements.Any Then
                current.Parent = container
            Else
                container = Nothing
                current.Header = Nothing
            End If
        Next
        close()
        Return parts
    End Function

    ''' <summary>
    ''' A markdown component: a line that holds one element alone, such as an index element with its src; Nothing for any other line.
    ''' </summary>
    <Extension>
    Public Function TryToMarkdownComponent(line As String) As XElement
        Dim text = line?.Trim
        If text Is Nothing OrElse Not text.StartsWith("<") OrElse Not text.EndsWith(">") Then Return Nothing
        Return text.TryToXElement
    End Function

    <Extension>
    Public Function HasMarkdownComponents(content As String) As Boolean
        Return content.EmptyIfNull.Lines.Any(Function(line) line.TryToMarkdownComponent IsNot Nothing)
    End Function

End Module

''' <summary>
''' The header of a markdown part ("|||" read as COLLECTION): its layout elements (CONTAINER, ITEM).
''' </summary>
<SDL("COLLECTION")>
Public Class CollectionStatement
    Public Property Elements As IEnumerable(Of IInfoElement)
End Class
