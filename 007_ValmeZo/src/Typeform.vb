' Wraps the Typeform REST API with a bearer token, taken by default from TypeformConfig. Each
' property issues a new GET without caching: the about endpoint serves the token check, alias and
' email, and the workspace list feeds Forms and the lookups by name. The base address can be
' overridden by the TYPEFORM_API_URL environment variable.
Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql
Imports System.Text.Json
Imports System
Imports System.Net.Http.Json
Imports System.Net.Http.Headers


Imports ValmeZo.Language

Public Class Typeform

    ''' <summary>
    ''' This initializer runs before the constructor body, so Api is ready when the endpoint URIs
    ''' are built from it.
    ''' </summary>
    ReadOnly Property Api As Uri = If(Environment.GetEnvironmentVariable("TYPEFORM_API_URL"), "https://api.typeform.com/").ToUri
    Private ReadOnly AboutUri As Uri
    Private ReadOnly WorkspacesUri As Uri


    Public ReadOnly Property Token As String

    Public Sub New()
        Me.New(TypeformConfig.Read.Token)
    End Sub

    Public Sub New(token As String)
        AboutUri = Api.CombineUrl("me")
        ' Only the first page of up to 200 workspaces is requested.
        WorkspacesUri = Api.CombineUrl($"workspaces?page=1&page_size=200")
        Me._Token = token
    End Sub

    Public Sub CheckToken()
        If Token Is Nothing Then Throw New CronoException(Literals.PersonalTokenNotDefined)
        Try
            GetJson(AboutUri)
        Catch ex As Exception
            ' Any failure of the request, such as a network error or a rejected token, is wrapped
            ' in a CronoException that keeps the original as its inner exception.
            Throw New CronoException(Literals.ItWasNotPossibleToValidateTheTokenItsProbablyNotValid, ex, False)
        End Try
    End Sub

    ReadOnly Property IsValidToken As Boolean
        Get
            ' Every read makes a request, and all exceptions are turned into False.
            Try
                CheckToken()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ReadOnly Property [Alias] As String
        Get
            Return GetJson(AboutUri).GetPropertyIfExists(Of String)("alias")
        End Get
    End Property

    ReadOnly Property Email As String
        Get
            Return GetJson(AboutUri).GetPropertyIfExists(Of String)("email")
        End Get
    End Property

    ReadOnly Property Workspaces As IEnumerable(Of TypeformWorkspace)
        Get
            Return GetJson(WorkspacesUri).
                GetProperty("items").
                ArrayItems.
                Select(Function(item) New TypeformWorkspace(item, Me))
        End Get
    End Property


    ReadOnly Property Forms As List(Of TypeformForm)
        Get
            Return Workspaces.SelectMany(Function(w) w.Forms).ToList
        End Get
    End Property


    Public Function GetJson(url As Uri) As JsonElement
        Return url.HttpGet(Of JsonElement)($"Bearer {Token}".NoTranslate)
    End Function

    Function FindForm(workspace As String, id As String) As TypeformForm
        ' Returns Nothing when no workspace name is equivalent to the given one.
        Return FindWorkspace(workspace)?.FindForm(id)
    End Function

    Function FindWorkspace(workspace As String) As TypeformWorkspace
        Return Workspaces.FirstOrDefault(Function(w) w.Name.EsEquivalente(workspace))
    End Function

    Shared Sub SaveToken(token As String)
        ' The stored config is read first so that its Connection survives when the token is
        ' replaced.
        Dim cfg = TypeformConfig.Read
        cfg.Token = token
        cfg.Save()
    End Sub
End Class
