' Expands a markdown template into final markdown, then into XML elements. Invoke starts Process,
' which emits text up to the first section link. It then repeats the remaining text once per data
' row of that section's display, with the row pushed as variables and as a one-row selection. Each
' plain part gets {{...}} interpolation, and its link lines are replaced by display placeholders,
' YouTube iframes or root-relative asset links. Those asset files are collected in Files. Invoke
' must run before GetXElements, which reads Result and uses Dic to swap each placeholder for its
' display's HTML.
Imports ValmeZo.ExtensionesDeString
Imports ValmeZo.ExtensionesDeUri
Imports Sydadex.Sql


Public Class SydadexMarkdownToMarkdownAction
	Inherits EngineAction

	Public Property File As FileLocation
	Public ReadOnly Property OriginalMarkdown As String
	Public Property Result As String
	Public ReadOnly Property Dic As New Dictionary(Of String, IDisplay)

	Public ReadOnly Property Files As New List(Of FileLocation)

	Public Sub New(originalMd As String)
		_OriginalMarkdown = originalMd
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		Dim sb As New System.Text.StringBuilder

		Process(sb, OriginalMarkdown.EmptyIfNull, engine)

		Result = sb.ToString.TrimAllWhitespace
	End Sub

	Private Sub Process(sb As System.Text.StringBuilder, content As String, engine As EngineContext)
		Dim sectionLink = content.GetMarkdownLinks.FirstOrDefault(Function(link) link.IsSection)
		Dim match = sectionLink?.Match
		Dim contentToProcess = If(match Is Nothing, content, match.TextBeforeMatch(content))

		ProcessPart(sb, contentToProcess, engine)

		If sectionLink IsNot Nothing Then
			Dim d = sectionLink.ReadDisplay(engine)

			Dim dp = d?.Panel

			Dim dt = d?.Table

			Dim selectionStack = engine.MarkdownOptions.SelectionStack

			' The text after the section link is processed recursively for each row, so a further
			' section link inside it nests another repetition.
			For Each dr In dt.DataRows
				Dim selection As New FilasSeleccionadas(dp.Consulta, {dr})
				Dim ct = match.TextAfterMatch(content)

				Dim d1 = dr.ToExpressionDictionary

				engine.AddVariables(d1)
				selectionStack.Push(selection)

				' The Finally block pops both stacks even when processing throws, and asserts that
				' each pop returns the objects pushed for this row, keeping the engine's stacks
				' balanced.
				Try
					Process(sb, ct, engine)
				Finally
					NotExpectedException.Assert(engine.ExpressionStack.Pop Is d1, "Problema imprevisto.")
					NotExpectedException.Assert(selectionStack.Pop Is selection, "Problema imprevisto.")
				End Try
			Next
		End If
	End Sub

	Private Sub ProcessPart(sb As System.Text.StringBuilder, content As String, engine As EngineContext)
		Dim content1 = GetContentAfterInterpolation(content, engine)

		For Each line In content1.Lines
			Dim link = line.MarkdownLink

			If link Is Nothing Then
				sb.AppendLine(line)
			Else
				ProcessLink(sb, link, line, engine)
			End If
		Next
	End Sub

	Private Sub ProcessLink(sb As System.Text.StringBuilder, link As MarkdownLink, line As String, engine As EngineContext)
		NotExpectedException.AssertIsNotNull(link, "Problema imprevisto.")
		Dim root = engine.MarkdownOptions?.RootDirectory
		Dim display = link?.ReadDisplay(engine)
		Dim uri = link.Link.TryToAbsoluteUri
		Dim relativeUri = link.Link.TryToUri

		If display IsNot Nothing Then
			ProcessDisplayLink(sb, display, engine)
		ElseIf uri.IsYouTubeVideo Then
			' The height is derived from a 16:9 ratio: 600 / (16/9) = 337.5, which CInt rounds to
			' 338.
			Dim w = 600
			Dim r = 16.0 / 9
			Dim video = uri.YouTubeVideoId
			Dim u = $"https://www.youtube.com/embed/{video}".ToUri
			Dim px = <p><iframe class="youtube" frameborder="0" allowfullscreen=""></iframe></p>
			Dim iframe = px.Elements.Single
			iframe.SetAttributeValue("src", u.ToString)
			iframe.SetAttributeValue("width", w)
			iframe.SetAttributeValue("height", CInt(w / r))
			sb.AppendLine(px.ToXml)
		ElseIf uri IsNot Nothing Or root Is Nothing Then
			sb.AppendLine(line)
		ElseIf relativeUri Is Nothing OrElse relativeUri.IsAbsolute Then
			sb.AppendLine(line)
		Else
			' A relative link is rewritten only if it resolves from the current file to an
			' existing site asset. The link then becomes "/" plus its path under the root, and the
			' file is recorded in Files.
			Dim targetFile = Me.File?.GetTargetLocationAfter(relativeUri, root).IfExists

			If targetFile IsNot Nothing AndAlso targetFile.FileExtension.IsSiteAsset Then
				Files.Add(targetFile)

				link.Link = $"/{root.RelativePath(targetFile)}"

				sb.AppendLine(link.Markdown)
			Else
				sb.AppendLine(line)
			End If
		End If
	End Sub

	Private Sub ProcessDisplayLink(sb As System.Text.StringBuilder, display As IDisplay, engine As EngineContext)
		Dim px = display.DisplayElement

		' The blank line after the display markup keeps it in its own markdown block, so
		' GetXElements can find it later by its id.
		sb.AppendLine(px.ToString)
		sb.AppendLine()

		[Try](Function() display.GetJson(), Nothing)

		Dim key = px.GetIdAttribute

		' Dictionary.Add throws if two displays on the page share the same id.
		Me.Dic.Add(key, display)
	End Sub

	Private Shared Function GetContentAfterInterpolation(content As String, engine As EngineContext) As String
		' The lazy pattern makes "{{a}} and {{b}}" two separate matches instead of one spanning
		' both.
		Dim s = "{{(.*?)}}"

		Dim s1 = RegExReplace(content, s, Function(m) ApplyInterpolation(m, engine))

		Return s1
	End Function

	Private Shared Function ApplyInterpolation(match As System.Text.RegularExpressions.Match, engine As EngineContext) As String
		Try
			Return match.Groups(1).Value.ToExpression(Nothing).Evaluate(engine).ToString

		Catch ex As Exception
			' A failed expression is replaced by a one-line error span, so ProcessPart still sees
			' the line as a single line.
			Dim px = <span/>
			px.AddText(ex.Message)
			px.AddClass("error-message")

			Return px.ToString.EnUnaLinea
		End Try
	End Function

	Public Function GetXElements() As IEnumerable(Of XElement)
		Dim s2 = Me.Result.MarkDownTransform
		Dim pic As New List(Of XElement)

		For Each e In s2.ToXElements.EmptyIfNull

			' Markdown may wrap a placeholder in a paragraph, so the id is read either from the
			' element itself or from the paragraph's single child. An unknown id contributes no
			' elements.
			If e.IsDisplay OrElse e.IsParagraphWithDisplay Then
				Dim k = If(e.IsDisplay, e, e.Elements.Single).GetIdAttribute
				Dim d = Me.Dic.GetIfExists(k)

				For Each m In (d?.HtmlElements()).EmptyIfNull
					pic.Add(m)
				Next
			Else
				pic.Add(e)
			End If
		Next

		For Each e In pic
			' Headings without an id get one derived from their text, so they can be linked to.
			If e.IsNamed("h1", "h2", "h3", "h4", "h5", "h6") Then
				If Not e.HasAttribute("id") Then
					e.AddAttribute("id", e.Value.NiceUrlName)
				End If
			End If
		Next

		Return pic
	End Function

	''' <summary>
	''' Instead of throwing, a failure becomes a single element that carries the exception message.
	''' </summary>
	Public Function TryGetElements() As IEnumerable(Of XElement)
		Try
			Return GetXElements()
		Catch ex As Exception
			Return {ex.XElementMessage}
		End Try
	End Function

End Class
