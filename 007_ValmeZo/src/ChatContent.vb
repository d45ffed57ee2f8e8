' Base for one piece of message content, serialized polymorphically with a "type" discriminator
' that selects the text, error or query subclass. GetContent splits a raw model reply into
' alternating text and query parts at code-fence lines. Execute is a hook that returns the content
' unchanged unless a subclass overrides it, as query content does.
Imports System.Text
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<JsonNamingCamelCasePolicy, JsonPolymorphic(TypeDiscriminatorPropertyName:="type"),
     JsonDerivedType(GetType(ChatTextContent), "text"),
     JsonDerivedType(GetType(ChatErrorContent), "error"),
     JsonDerivedType(GetType(ChatQueryContent), "query")>
Public MustInherit Class ChatContent
    Public MustOverride Function RawText() As String
    Public Shared Function TextContent(part As String) As ChatContent
        Return New ChatTextContent With {
            .Text = part
        }
    End Function
    ''' <summary>
    ''' Example: "Hi", "```sql", "SELECT 1", "```", "Bye" yields text "Hi", query "SELECT 1", text
    ''' "Bye"; the fence lines are dropped, including any tag after the backticks.
    ''' </summary>
    Public Shared Function GetContent(content As String) As IEnumerable(Of ChatContent)
        Dim chatContentActual As ChatContentTypes = ChatContentTypes.Text
        Dim builder As New StringBuilder
        Dim resp As New List(Of ChatContent)
        For Each line In content.EmptyIfNull.Lines
            If line.TrimAllWhitespace.StartsWith("```") Then
                resp.Add(GetContent(builder.ToString, chatContentActual))
                builder = New StringBuilder
                ' Each fence line toggles the mode, so an unclosed fence leaves the remaining
                ' lines as a query.
                chatContentActual = If(chatContentActual = ChatContentTypes.Text, ChatContentTypes.Query, ChatContentTypes.Text)
            Else
                builder.AppendLine(line)
            End If
        Next
        ' Flushes the segment after the last fence, or the whole input if it has no fences.
        resp.Add(GetContent(builder.ToString, chatContentActual))
        Return resp.SkipNulls
    End Function
    Private Shared Function GetContent(content As String, contentType As ChatContentTypes) As ChatContent
        ' Empty segments, such as the gap between two adjacent fences, give Nothing, which
        ' SkipNulls removes.
        If content.IsNullOrEmpty Then
            Return Nothing
        End If
        If contentType = ChatContentTypes.Text Then
            Return ChatContent.TextContent(content)
        ElseIf contentType = ChatContentTypes.Query Then
            Return New ChatQueryContent With {
                .Query = content
            }
        Else
            Throw New NotExpectedException
        End If
    End Function
    Public Overrides Function ToString() As String
        Return Me.JsonSerialize
    End Function
    Public Overridable Function Execute(CatalogDefinition As ICommonCatalog, dwhUser As DwhUser) As ChatContent
        Return Me
    End Function
End Class
