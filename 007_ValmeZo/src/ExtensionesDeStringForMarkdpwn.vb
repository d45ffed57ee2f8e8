' Markdown helpers that replace {{expression}} placeholders with values evaluated against an
' EngineContext, find image links written as ![alt](target), and run a MarkdownBuilderAction over
' text or a file. The result is either an XDocument page or the body elements of a mail. The text
' and file entry points all reach the string BuildMarkdown overloads, which build the action, call
' Process with the engine, and only then read the result. NiceTemplate places the produced
' elements into a shared HTML template.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports System.Text.RegularExpressions

Public Module ExtensionesDeStringForMarkdpwn

    ''' <summary>
    ''' The lazy group stops at the first closing pair, so "a {{x}} b {{y}}" gives two matches with
    ''' inner texts "x" and "y".
    ''' </summary>
    Private Const InterpolationPattern As String = "{{(.*?)}}"

    <Extension>
    Public Function InterpolateSingleBrackets(text As String, engine As EngineContext) As String
        Return text.ToStringInterpolationExpression.Evaluate(Of String)(engine)
    End Function

    <Extension>
    Public Function Interpolate(text As String, Optional engine As EngineContext = Nothing) As String
        ' With handleError off, a failing placeholder throws to the caller instead of being
        ' written into the output.
        Return text.InterpolateMarkdown(handleError:=False, engine)
    End Function

    <Extension>
    Public Function InterpolateMarkdown(text As String, Optional engine As EngineContext = Nothing) As String
        ' With handleError on, a failing placeholder is replaced by an error span and the other
        ' placeholders are still evaluated.
        Return text.InterpolateMarkdown(handleError:=True, engine)
    End Function

    <Extension>
    Public Function HasInterpolation(text As String) As Boolean
        Return text.EmptyIfNull.RegExMatches(InterpolationPattern).Any
    End Function

    <Extension()>
    Private Function InterpolateMarkdown(text As String, handleError As Boolean, Optional engine As EngineContext = Nothing) As String
        If text Is Nothing Then
            Return Nothing
        End If
        ' Nothing is returned for null input, and text without placeholders passes through
        ' unchanged.
        Return text.RegExReplace(InterpolationPattern,
            Function(match)
                Try
                    ' Group 1 is the text between the braces; it is parsed and evaluated, and its
                    ' string form replaces the whole {{...}} match.
                    Return match.Groups.Item(1).Value.ToExpression(Nothing).Evaluate(engine).ToString
                Catch ex As Exception
                    If handleError Then
                        ' The exception message becomes a single-line span with class
                        ' error-message, so the failure shows up in the rendered HTML.
                        Dim span As New XElement("span")
                        span.AddText(ex.Message)
                        span.AddClass("error-message")
                        Return span.ToString.EnUnaLinea
                    Else
                        Throw
                    End If
                End Try
            End Function)
    End Function

    <Extension()>
    Public Function IsMarkdownLink(md As String) As Boolean
        md = md.TrimAllWhitespace
        ' "![a](b.png)" passes; "![a](b)![c](d)" has the right start and end but gives two
        ' matches, so it returns False.
        If md.StartsWith("![") AndAlso md.EndsWith(")") Then
            Return md.MarkdownLinkMatches.Count = 1
        End If
        Return False
    End Function

    <Extension()>
    Public Function GetMarkdownLinks(mdText As String) As List(Of MarkdownLink)
        Return mdText.MarkdownLinkMatches.Select(Function(m) New MarkdownLink(m, mdText)).ToList
    End Function

    <Extension()>
    Public Function MarkdownLinkMatches(text As String) As List(Of Match)
        ' Only image links with a leading ! match; group 1 is the alt text up to the first ] and
        ' group 2 is the target up to the first ).
        Return text.Matches("\!\[([^\]]*)\]\(([^\)]*)\)", RegexOptions.Singleline)
    End Function

    <Extension()>
    Public Function MarkdownLink(mdLine As String) As MarkdownLink
        Dim md = mdLine.TrimAllWhitespace
        ' Unlike IsMarkdownLink, a trailing ) is not required, and the link is built from the
        ' trimmed text rather than mdLine.
        If md.StartsWith("![") Then
            Dim links = md.GetMarkdownLinks
            If links.Count = 1 Then
                Return links.Single
            End If
        End If
        Return Nothing
    End Function

    <Extension()>
    Public Function NiceTemplate(content As IEnumerable(Of XElement), Optional opt As MarkdownOptions = Nothing) As XDocument
        Dim htmlMarkdown = CommonResources.MarkdownTemplateHtml(opt)
        Dim slotArticle = htmlMarkdown.SlotArticle
        Dim slotParent = slotArticle.Parent
        ' The slot is removed and the content is appended to its parent, so the content ends up
        ' after the parent's other children rather than at the slot's former position.
        slotArticle.Remove()
        slotParent.Add(content)
        Return htmlMarkdown
    End Function

    <Extension()>
    Public Function NiceMarkdownTransform(md As String, Optional engine As EngineContext = Nothing) As XDocument
        Dim file As FileLocation = Nothing
        Dim root As IDirectoryLocation = Nothing
        ' Typed locals select the four-parameter overload, with no file and no root.
        Return NiceMarkdownTransform(md, file, root, engine)
    End Function

    <Extension()>
    Public Function NiceMarkdownTransform(md As String, file As FileLocation, root As IDirectoryLocation, engine As EngineContext) As XDocument
        Return md.BuildMarkdown(file, root, engine).NiceMarkdownTransform
    End Function

    <Extension()>
    Public Function BuildMarkdown(file As FileLocation, engine As EngineContext) As MarkdownBuilderAction
        ' The YAML header is left out of the content, and the file's own Root is used as the root.
        Return file.ReadContentWithoutYaml.BuildMarkdown(file, file.Root, engine)
    End Function

    <Extension()>
    Public Function BuildMarkdownMail(file As FileLocation, engine As EngineContext) As IEnumerable(Of XElement)
        Return file.BuildMarkdownMail(file.Root, engine)
    End Function

    <Extension()>
    Public Function BuildMarkdownMail(file As FileLocation, root As IDirectoryLocation, engine As EngineContext) As IEnumerable(Of XElement)
        Return file.ReadContentWithoutYaml.BuildMarkdownMail(file, root, engine)
    End Function

    <Extension()>
    Public Function BuildMarkdown(original As String, file As FileLocation, root As IDirectoryLocation, engine As EngineContext) As MarkdownBuilderAction
        Dim mdBuilderAction = original.GetMarkdownBuilderAction(file, root, isMail:=False)
        ' Process must run before the action is returned, because callers read its results.
        mdBuilderAction.Process(engine)
        Return mdBuilderAction
    End Function

    <Extension()>
    Public Function BuildMarkdownMail(original As String, file As FileLocation, root As IDirectoryLocation, engine As EngineContext) As IEnumerable(Of XElement)
        Dim mdBuilderAction = original.GetMarkdownBuilderAction(file, root, isMail:=True)
        mdBuilderAction.Process(engine)
        ' Mail building returns only the body elements after processing, not the action itself.
        Return mdBuilderAction.Body
    End Function

    <Extension()>
    Private Function GetMarkdownBuilderAction(original As String, file As FileLocation, root As IDirectoryLocation, isMail As Boolean) As MarkdownBuilderAction
        Return New MarkdownBuilderAction(original, file, root) With {
            .IsMail = isMail
        }
    End Function

    <Extension()>
    Function MarkdownTransform(markdownText As String) As String
        ' Null text is converted as an empty string.
        Return Statics.MarkdownConverter.MarkDownTransform(markdownText.EmptyIfNull, Nothing)
    End Function

End Module
