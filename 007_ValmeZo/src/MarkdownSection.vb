' Parses markdown into a tree of sections split on {{{SECTION}}} and {{{END SECTION}}} markers and
' renders the tree to XElements. A nested section that starts with a fenced code block becomes a
' query section, and its remaining content is rendered once per result row with that row's values
' pushed as engine variables. Section numbers come from a counter held by the root section.
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Sydadex.Sql
Imports ValmeZo.Language

Public Class MarkdownSection

  ''' <summary>
  ''' Only the root's counter is used, because nested sections delegate to it, so numbers are unique
  ''' within one tree.
  ''' </summary>
  Private _NextNumber As Integer = 0

  Public Sub New(ByVal content As String)
    MyClass.New(content, Nothing)

  End Sub

  Private Sub New(ByVal content As String,
                  ByVal parent As MarkdownSection)
    Dim codeMatch As Match = Nothing
    Me.ParentSection = parent

    Me.SectionNumber = Me.GetNextNumber()

    ' Only nested sections can start with a query block; the root treats fenced code as plain
    ' content.
    If parent IsNot Nothing Then
      Dim codeRegexp As String = NoTranslate("^\s*```(.*?)```")
      codeMatch = content.Matches(codeRegexp, RegexOptions.Singleline).FirstOrDefault
    End If

    If codeMatch IsNot Nothing Then

      Dim code As String = codeMatch.Groups(1).Value
      Me._Query = code.ToQueryStatement

      ' Per-row rendering uses the text after the code block, and no subsection parsing happens
      ' for a query section.
      Me.Content = content.Substring(codeMatch.Length)
      Return
    End If

    Dim sectionRegexp As String = NoTranslate("{{{(?i)SECTION}}}")
    Dim sectionMatch = content.Matches(sectionRegexp, RegexOptions.Singleline).FirstOrDefault

    Me.Content = sectionMatch.TextBeforeMatch(content)
    Dim afterSection = sectionMatch.TextAfterMatch(content)
    If afterSection IsNot Nothing Then

      Dim endRegexp As String = NoTranslate("{{{(?i)END SECTION}}}")
      ' The first SECTION pairs with the last END SECTION, so A{{{SECTION}}}B{{{SECTION}}}C{{{END
      ' SECTION}}}D{{{END SECTION}}}E gives Content A, EndContent E, and a subsection parsed from
      ' the inner text.
      Dim endMatch = afterSection.Matches(endRegexp, RegexOptions.Singleline).LastOrDefault
      Me.Subsection = New MarkdownSection(endMatch.TextBeforeMatch(afterSection), Me)
      Me.EndContent = endMatch.TextAfterMatch(afterSection)

    End If

  End Sub

  Public Property Content As String

  Public Property Subsection As MarkdownSection

  Public Property EndContent As String

  Public ReadOnly Property Query As IQueryStatement

  Public Function GetXElements(ByVal engine As EngineContext) As IEnumerable(Of XElement)

    Dim result As New List(Of XElement)
    If Me.Query IsNot Nothing Then
      result.AddRange(Me.GetXElements(Me.Query, engine))
    Else
      result.AddRange(Me.GetXElements(Me.Content, engine))
      result.AddRange((Me.Subsection?.GetXElements(engine)).EmptyIfNull)
      result.AddRange(Me.GetXElements(Me.EndContent, engine))
    End If
    Return result

  End Function

  Public Property SectionNumber As String

  Public Property ParentSection As MarkdownSection

  Private Function GetNextNumber() As Integer
    If Me.ParentSection Is Nothing Then
      Me._NextNumber += 1
      Return Me._NextNumber
    Else
      Return Me.ParentSection.GetNextNumber()
    End If
  End Function

  Private Iterator Function GetXElements(ByVal content As String,
                                         ByVal engine As EngineContext) As IEnumerable(Of XElement)
    If content.IsNullOrEmpty Then Return

    ' This is set before templates run so they can see the section they render in.
    engine.MarkdownOptions.CurrentSection = Me

    content = content.ApplyMarkdownTemplates(engine)

    Dim parts = content.MarkdownParts
    For Each part In parts
      If part.IsContainer Then
        Dim container = part.ContainerElement.DivItem
        ' Children of a container go inside its div and are skipped as top-level parts below; each
        ' child must yield exactly one element.
        Dim items = parts.Where(Function(p) p.Parent Is part.ContainerElement) _
                         .Select(Function(p) p.GetXElements(engine).Single) _
                         .ToList
        container.Add(items)
        Yield container
      Else
        If part.Parent Is Nothing Then
          For Each e In part.GetXElements(engine)
            Yield e
          Next
        End If
      End If
    Next

  End Function

  Public Iterator Function GetXElements(ByVal query As IQueryStatement,
                                        ByVal engine As EngineContext) As IEnumerable(Of XElement)

    Dim table = query.ExecuteQuery(engine)
    For Each row In table.DataRows
      ' A fresh child section for each row re-parses the content, so nested sections see that
      ' row's variables.
      Dim section As New MarkdownSection(Me.Content, Me)
      Dim expressions = row.ToExpressionDictionary
      engine.AddVariables(expressions)
      Try
        For Each e In section.GetXElements(engine)
          Yield e
        Next
      Finally
        ' This also runs when enumeration stops early; if the popped entry is not this row's
        ' dictionary, the stack is out of step and NotExpectedException is thrown.
        If engine.ExpressionStack.Pop IsNot expressions Then Throw New NotExpectedException
      End Try
    Next

  End Function

End Class
