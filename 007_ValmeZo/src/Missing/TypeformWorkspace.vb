Imports System.Text.Json
Imports Sydadex.Sql

''' <summary>
''' A workspace of the survey service, read from its "workspaces" list (Typeform.Workspaces); its forms are
''' read from "forms?workspace_id=" on each call. Only the simple properties become columns (BULK TYPE FORM).
''' </summary>
Public Class TypeformWorkspace

    Private ReadOnly Service As Typeform

    Public Sub New(item As JsonElement, service As Typeform)
        Me.Service = service
        Me.Id = item.GetPropertyIfExists(Of String)("id")
        Me.Name = item.GetPropertyIfExists(Of String)("name")
    End Sub

    Public ReadOnly Property Id As String
    Public ReadOnly Property Name As String

    ''' <summary>The forms of the workspace, each read whole (with its fields).</summary>
    Public Function Forms() As List(Of TypeformForm)
        Return Service.GetJson(Service.Api.CombineUrl($"forms?workspace_id={Id}&page_size=200")).
            GetProperty("items").
            ArrayItems.
            Select(Function(item) New TypeformForm(Service.GetJson(Service.Api.CombineUrl($"forms/{item.GetPropertyIfExists(Of String)("id")}")), Me, Service)).
            ToList
    End Function

    ''' <summary>The form of that id; Nothing when the workspace has none.</summary>
    Public Function FindForm(id As String) As TypeformForm
        Return Forms.FirstOrDefault(Function(f) f.Id = id)
    End Function

End Class

''' <summary>
''' A form with its fields (the "forms/{id}" document); its responses are read from "forms/{id}/responses".
''' </summary>
Public Class TypeformForm

    Private ReadOnly Service As Typeform

    Public Sub New(form As JsonElement, workspace As TypeformWorkspace, service As Typeform)
        Me.Service = service
        Me.Id = form.GetPropertyIfExists(Of String)("id")
        Me.Title = form.GetPropertyIfExists(Of String)("title")
        Me.WorkspaceId = workspace?.Id
        Dim fieldsElement As JsonElement
        _FieldList = If(form.TryGetProperty("fields", fieldsElement),
                        fieldsElement.ArrayItems.Select(Function(f) New TypeformField(f, Me.Id)).ToList,
                        New List(Of TypeformField))
    End Sub

    Public ReadOnly Property Id As String
    Public ReadOnly Property Title As String
    Public ReadOnly Property WorkspaceId As String

    Private ReadOnly _FieldList As List(Of TypeformField)
    Public Function Fields() As List(Of TypeformField)
        Return _FieldList
    End Function

    ''' <summary>
    ''' One row per response (its id and submission date) and one text column per field, named by its title;
    ''' the table is named by the form's title.
    ''' </summary>
    Public Function ResponsesDataTable() As DataTable
        Dim dt As New DataTable(Title)
        dt.Columns.Add("response_id", GetType(String))
        dt.Columns.Add("submitted_at", GetType(String))
        For Each f In _FieldList
            If Not dt.Columns.Contains(f.Title) Then dt.Columns.Add(f.Title, GetType(String))
        Next
        Dim responses = Service.GetJson(Service.Api.CombineUrl($"forms/{Id}/responses?page_size=1000")).GetProperty("items").ArrayItems
        For Each response In responses
            Dim row = dt.NewRow
            row("response_id") = response.GetPropertyIfExists(Of String)("response_id")
            row("submitted_at") = response.GetPropertyIfExists(Of String)("submitted_at")
            Dim answers As JsonElement
            If response.TryGetProperty("answers", answers) Then
                For Each answer In answers.ArrayItems
                    Dim fieldId = answer.GetProperty("field").GetPropertyIfExists(Of String)("id")
                    Dim field = _FieldList.FirstOrDefault(Function(f) f.Id = fieldId)
                    If field IsNot Nothing Then row(field.Title) = AnswerText(answer)
                Next
            End If
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

    ''' <summary>The answer as text: the value under its "type" (a choice gives its label, several choices their labels).</summary>
    Private Shared Function AnswerText(answer As JsonElement) As String
        Dim kind = answer.GetPropertyIfExists(Of String)("type")
        Dim value As JsonElement
        If kind Is Nothing OrElse Not answer.TryGetProperty(kind, value) Then Return Nothing
        Select Case value.ValueKind
            Case JsonValueKind.Object
                Dim labels As JsonElement
                If value.TryGetProperty("labels", labels) Then Return String.Join(", ", labels.ArrayItems.Select(Function(l) l.GetString))
                Return value.GetPropertyIfExists(Of String)("label")
            Case JsonValueKind.String
                Return value.GetString
            Case Else
                Return value.GetRawText
        End Select
    End Function

End Class

''' <summary>A question of a form (its id, title and type).</summary>
Public Class TypeformField

    Public Sub New(field As JsonElement, formId As String)
        Me.Id = field.GetPropertyIfExists(Of String)("id")
        Me.Title = field.GetPropertyIfExists(Of String)("title")
        Me.Type = field.GetPropertyIfExists(Of String)("type")
        Me.FormId = formId
    End Sub

    Public ReadOnly Property Id As String
    Public ReadOnly Property Title As String
    Public ReadOnly Property Type As String
    Public ReadOnly Property FormId As String

End Class
