' Collects what one API call carries: host, path, HTTP method, query string, body, authorization
' token and authenticated user, plus SQL variables and the queries executed while serving it. It
' is built either from an ASP.NET Core request or from a bare path with an optional user. Setting
' User keeps the matching user variable in Variables in step.
Imports Sydadex.Sql
Imports ValmeZo
Public Class ApiRequest
    Public Property ExecutedQueries As List(Of RenreVoExecutionRequest) = New List(Of RenreVoExecutionRequest)
    Public ReadOnly Property ExecutedSqlQueries As IEnumerable(Of String)
        Get
            Return ExecutedQueries.AllSqls()
        End Get
    End Property

    Public ReadOnly Property Host As String
    Public ReadOnly Property Path As String
    Public ReadOnly Variables As New List(Of Sql.ISqlVariable)
    Public Property PathDictionary As StringDictionary(Of String)
    Public Property Method As Net.Http.HttpMethod = Net.Http.HttpMethod.Get
    Public Property QueryString As StringDictionary(Of String)
    Public Property AuthorizationToken As ConcatAuthorization
    Public Property Body As String
    Private _Filter As Object
    Public Property Filter As Object
        Get
            Return _Filter
        End Get
        Set
            _Filter = Value
        End Set
    End Property

    Public Property HttpRequest As Microsoft.AspNetCore.Http.HttpRequest

    Public ReadOnly Property BodyDictionary As ObjectDictionary
        Get
            Return Me.Body?.JsonToDictionary
        End Get
    End Property

    Private _User As AuthenticatedUser
    Public Property User As AuthenticatedUser
        Get
            Return _User
        End Get
        Set
            Me._User = Value
            ' Any variable with the user variable's name is removed before the new one is added,
            ' so reassigning User replaces the value instead of adding a second one; Remove does
            ' nothing when none was found.
            Dim uservariable = AuthenticatedUser.GetUserVariable(User?.Username)
            Dim var = (From v In Variables Where v.Name = uservariable.Name).FirstOrDefault
            Me.Variables.Remove(var)
            Me.Variables.Add(AuthenticatedUser.GetUserVariable(User?.Username))
        End Set
    End Property

    Public Sub New(Req As Microsoft.AspNetCore.Http.HttpRequest)
        Me.HttpRequest = Req
        Me._Host = Req.Host.ToString
        Me._Path = Req.Path
        Me.Method = Req.Method.ToHttpMethod
        Me.QueryString = New StringDictionary(Of String)
        For Each o In EmptyIfNull(Req.Query)
            ' Multi-valued query keys are joined into one string by StringValues.ToString.
            Me.QueryString.Add(o.Key, o.Value.ToString)
        Next
        ' An empty body is stored as Nothing, so BodyDictionary then returns Nothing too.
        Me.Body = Req.ContentString.NullIfEmpty
        Me.AuthorizationToken = Req.ConcatAuthorizationToken
    End Sub

    Public Sub New(Path As String)
        Me.New(Path, Nothing)
    End Sub


    Public Sub New(Path As String, User As AuthenticatedUser)
        Me._Path = Path
        ' This goes through the User setter even when User is Nothing, so Variables still gets a
        ' user variable built from a Nothing username.
        Me.User = User
    End Sub

    Public Function MethodAndPath() As String
        Return $"{Method.ToString} {Path}"
    End Function

End Class
