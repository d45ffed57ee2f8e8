' Expands a markdown document against an engine. It interpolates expressions, transforms code
' blocks, replaces links to display files with rendered placeholders, repeats section content once
' per data row and records linked site assets. Process or Invoke must run first, because they fill
' Markdown, Dic and Files, which Body, PreviewHtml and the other output properties read. Body
' turns the markdown into HTML elements and swaps each registered placeholder for its display's
' HTML. Relative links are resolved by Combine against the document's directory and Root.
Imports System.Text
Imports System.Text.Json
Imports Sydadex.Sql

Public Class MarkdownBuilderAction
    Inherits EngineAction

    Public ReadOnly Property Root As IDirectoryLocation
    Public ReadOnly Property File As FileLocation
    Public ReadOnly Property OriginalMarkdown As String
    Public Property Markdown As String
    ''' <summary>
    ''' Keyed by the id attribute of each display placeholder, so that Body can find the display
    ''' again.
    ''' </summary>
    Public ReadOnly Property Dic As New Dictionary(Of String, IDisplay)
    ''' <summary>
    ''' Collects existing site-asset files found through relative links while processing.
    ''' </summary>
    Public ReadOnly Property Files As New List(Of FileLocation)

    ''' <summary>
    ''' While true, displays render for mail and panels are not registered in Dic.
    ''' </summary>
    Public Property IsMail As Boolean = True
    ''' <summary>
    ''' Only Process(engine) assigns this, so calling Invoke directly hands Nothing options to the
    ''' displays.
    ''' </summary>
    Private Options As MarkdownOptions

    Public Sub New(originalMd As String, fileLocation As FileLocation, rootDirectory As IDirectoryLocation)
        Me.OriginalMarkdown = originalMd
        Me.File = fileLocation
        ' Without an explicit root, the file's own root is used.
        Me.Root = rootDirectory.IfIsNull(fileLocation?.Root)
    End Sub

    Public Sub Process(engine As EngineContext)

        If engine Is Nothing Then
            engine = New EngineContext
        End If

        Me.Options = New MarkdownOptions
        ' Options must exist before Invoke, because displays and links read them.
        Me.Invoke(engine)

    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)

        Dim sb As New StringBuilder()

        Me.Process(sb, Me.OriginalMarkdown.EmptyIfNull(), engine)
        Me.Markdown = sb.ToString.TrimAllWhitespace()

    End Sub

    ''' <summary>
    ''' Works recursively. Text before the first section link is processed normally, and the
    ''' remaining text is then processed once per row of that section's table, so later section
    ''' links nest inside it. For example, a table with three rows emits the remaining text three
    ''' times, each time with that row's variables.
    ''' </summary>
    Private Sub Process(sb As StringBuilder, content As String, engine As EngineContext)

        Dim sectionLink = content.GetMarkdownLinks.
                           FirstOrDefault(Function(link) link.IsSection)

        Dim sectionMatch = sectionLink?.Match

        ' With no section link, the whole content goes to ProcessPart and the loop below is
        ' skipped.
        Dim textBeforeMatch = If(sectionMatch Is Nothing, content, sectionMatch.TextBeforeMatch(content))

        Me.ProcessPart(sb, textBeforeMatch, engine)

        If sectionLink IsNot Nothing Then

            Dim uriBlock = Me.Combine(sectionLink.Uri)

            Dim display = uriBlock?.ReadDisplay(Me.Options, engine)
            Dim source = display?.Source
            Dim dt = display?.Table

            For Each dr As DataRow In dt.DataRows

                Dim textAfterMatch = sectionMatch.TextAfterMatch(content)
                ' AddVariables is expected to push this dictionary onto ExpressionStack, since the
                ' Finally block pops it and asserts it is the same instance.
                Dim variables = dr.ToExpressionDictionary
                engine.AddVariables(variables)

                Dim selection As FilasSeleccionadas = Nothing
                ' Only catalog sources push a selection holding the current row.
                If TypeOf source Is DisplaySourceCatalog Then
                    Dim query = DirectCast(source, DisplaySourceCatalog).Query
                    selection = New FilasSeleccionadas(query, {dr})

                    engine.SelectionStack.Push(selection)
                End If

                ' The Finally block keeps both stacks balanced even when nested processing throws.
                Try
                    Me.Process(sb, textAfterMatch, engine)
                Finally

                    NotExpectedException.Assert((engine.ExpressionStack.Pop Is variables),
                                                "Problema imprevisto.")

                    If TypeOf source Is DisplaySourceCatalog Then
                        NotExpectedException.Assert((engine.SelectionStack.Pop Is selection),
                                                        "Problema imprevisto.")
                    End If
                End Try
            Next
        End If


    End Sub


    Private Sub ProcessPart(sb As StringBuilder, content As String, engine As EngineContext)

        ' Interpolation runs before the code-block transform, and only then are links looked for
        ' line by line.
        Dim contentAfterInterpolation = GetContentAfterInterpolation(content, engine)
        Dim contentAfterCodeBlock = GetContentAfterCodeBlockTransform(contentAfterInterpolation, engine)

        For Each line In contentAfterCodeBlock.Lines()

            ' At most one link per line is handled, and lines without a link are copied unchanged.
            Dim link = line.MarkdownLink()

            If link Is Nothing Then
                sb.AppendLine(line)
            Else
                Me.ProcessLink(sb, link, line, engine)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Cases are tried in order: an existing display file, a YouTube video, any other absolute URL,
    ''' a missing or absolute Uri, and finally a relative path that may be a site asset.
    ''' </summary>
    Private Sub ProcessLink(sb As StringBuilder, link As MarkdownLink, line As String, engine As EngineContext)

        NotExpectedException.AssertIsNotNull(link, "Problema imprevisto.")

        Dim uri = link.Uri
        Dim linkedFile = Me.Combine(uri).IfExists
        Dim display = linkedFile?.ReadDisplay(Me.Options, engine)
        Dim absoluteUriTest = link.Url.TryToAbsoluteUri
        Dim absoluteNivedaluriTest = link.Uri

        If display IsNot Nothing Then
            display.AlternativeText = link.Text
            Me.ProcessDisplayLink(sb, display, engine)
        ElseIf absoluteUriTest.IsYouTubeVideo Then
            ' With width 600 and ratio 16/9, the height is CInt(337.5), which banker's rounding
            ' makes 338.
            Dim youTubeWidth = 600

            Dim ratio = 16 / 9

            Dim youTubeVideoId = absoluteUriTest.YouTubeVideoId

            ' embed version
            Dim youTubeUri = $"https://www.youtube.com/embed/{youTubeVideoId}".ToUri

            Dim element = _
                <p>
                    <iframe class="youtube" frameborder="0" allowfullscreen=""></iframe>
                </p>

            With element.Elements.Single

                .SetAttributeValue("src", youTubeUri.ToString)
                .SetAttributeValue("width", youTubeWidth)
                .SetAttributeValue("height", CInt(youTubeWidth / ratio))

            End With

            sb.AppendLine(element.ToXml)

        ElseIf absoluteUriTest IsNot Nothing Then
            sb.AppendLine(line)
        ElseIf absoluteNivedaluriTest Is Nothing OrElse absoluteNivedaluriTest.IsAbsoluteUri Then
            sb.AppendLine(line)
        Else

            Dim file2 = Me.Combine(absoluteNivedaluriTest).IfExists

            ' An existing asset is recorded in Files, and its link is rewritten as a path from the
            ' file's root with a leading slash; anything else keeps its original line.
            If file2 IsNot Nothing AndAlso file2.FileExtension.IsSiteAsset Then


                Me.Files.Add(file2)
                link.Url = $"/{Me.File.Root.RelativePath(file2)}"
                sb.AppendLine(link.Markdown)
            Else
                sb.AppendLine(line)
            End If

        End If

    End Sub

    Private Sub ProcessDisplayLink(sb As StringBuilder, display As IDisplay, engine As EngineContext)

        display.IsMail = Me.IsMail
        ' The element is written as a placeholder followed by a blank line so that it stays a
        ' separate block in the markdown.
        Dim element = display.DisplayElement

        sb.AppendLine(element.ToString)
        sb.AppendLine()

        ' Outside mail mode, panels add their references and are stored in Dic under the
        ' placeholder id; Dic.Add throws if two panels share an id.
        If (TypeOf display Is DevExpressPanel) And Me.IsMail = False Then

            Me.Options.AddDevExpressReferences()

            CoreModule.Try(Of JsonElement)(Function() display.GetJson, Nothing)

            Dim originalId = element.GetIdAttribute

            Me.Dic.Add(originalId, display)

        End If

    End Sub

    Private Shared Function GetContentAfterInterpolation(content As String, engine As EngineContext) As String

        Return content.InterpolateMarkdown(engine)

    End Function

    Private Shared Function GetContentAfterCodeBlockTransform(content As String, engine As EngineContext) As String

        Dim transformer As New MarkdownCodeBlockTransformer
        Return transformer.Transform(content, engine)

    End Function

    Public ReadOnly Property Body As IEnumerable(Of XElement)
        Get

            Dim str = Me.Markdown.MarkdownTransform()

            Dim elements = str.ToXElements.EmptyIfNull

            Dim list As New List(Of XElement)

            For Each element In elements

                ' A placeholder may appear on its own or as the single child of a paragraph. Its
                ' id selects the display, and one with no entry in Dic contributes no elements.
                If element.IsDisplay OrElse element.IsParagraphWithDisplay Then
                    Dim originalId = If(element.IsDisplay, element, element.Elements.Single).GetIdAttribute
                    Dim display = Me.Dic.GetIfExists(originalId)

                    For Each item In (display?.HtmlElements).EmptyIfNull

                        list.Add(item)

                    Next


                Else
                    list.Add(element)
                End If

            Next

            For Each e In list
                ' Headings without an id get one built from their text with NiceUrlName, while
                ' existing ids are kept.
                If e.IsNamed({"h1", "h2", "h3", "h4", "h5", "h6"}) AndAlso Not e.HasAttribute("id") Then
                    e.AddAttribute("id", e.Value.NiceUrlName)
                End If
            Next


            Return list

        End Get
    End Property

    ''' <summary>
    ''' On any exception, it returns a single element describing the error instead of throwing.
    ''' </summary>
    Public ReadOnly Property TryBody As IEnumerable(Of XElement)
        Get
            Try
                Return Me.Body
            Catch ex As Exception
                Return {ex.XElementMessage}
            End Try
        End Get
    End Property

    Public ReadOnly Property NiceMarkdownTransform As XDocument
        Get
            Return Me.TryBody.NiceTemplate(Me.Options)
        End Get
    End Property

    ''' <summary>
    ''' Relative images that exist on disk are inlined as base64 data URIs, with the file extension
    ''' as the image subtype, so the preview needs no file access.
    ''' </summary>
    Public ReadOnly Property PreviewHtml As XDocument
        Get
            Dim doc = Me.NiceMarkdownTransform
            Dim images = doc.GetDescendants("img")

            For Each img In images

                Dim uri = img.GetAttribute("src").ToUri

                If uri.IsRelativeUri Then
                    Dim file2 = Me.Combine(uri)

                    If file2 IsNot Nothing AndAlso file2.Exists Then

                        Dim src = $"data:image/{file2.FileExtension.ToString};base64,{Convert.ToBase64String(file2.ReadAllBytes())}".NoTranslate
                        img.SetAttributeValue("src", src)
                    End If
                End If
            Next


            Return doc
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no File or the URI is absolute. Otherwise it decodes URL
    ''' escapes, so "a%20b.png" becomes "a b.png", and resolves the path from the file's directory,
    ''' passing Root along.
    ''' </summary>
    Public Function Combine(relativeUri As Uri) As FileLocation

        If Me.File Is Nothing OrElse relativeUri.IsRelativeUri = False Then
            Return Nothing
        Else

            Dim uriString = relativeUri?.ToString().UrlDecode
            Dim file2 = Me.File.ParentDirectory.Combine(uriString, Me.Root)

            Return file2
        End If

    End Function


End Class
