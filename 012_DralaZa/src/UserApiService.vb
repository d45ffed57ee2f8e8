' Binds an ApiService to one user, so each call passes that user along without the caller
' repeating it. Post and Put are protected, which leaves them to subclasses.
Imports ValmeZo
Imports Sydadex.Sql

Public Class UserApiService
    Public Sub New(cat As ICommonCatalog)
        ' The catalog must be a CommonCatalog or the cast throws. The service starts with no user.
        Me.New(New ApiService(DirectCast(cat, CommonCatalog)), Nothing)
    End Sub

    Public Sub New(api As ApiService, user As AuthenticatedUser)
        Me.Api = api
        Me.User = user
    End Sub

    Public ReadOnly Property Catalog As ICommonCatalog
        Get
            Return Api.Catalog
        End Get
    End Property

    Public Property User As AuthenticatedUser

    Public Function GetObject(Of T)(path As String, Optional filter As Object = Nothing) As T
        Return API.GetObject(Of T)(path, User)
    End Function

    Public Function GetObjectArray(Of T)(path As String, Optional filter As Object = Nothing) As IEnumerable(Of T)
        Return API.GetObjectArray(Of T)(path, User, filter)
    End Function

    Protected Function Post(Of T)(path As String, obj As T) As String
        Return Api.Post(path, obj, User)
    End Function

    Protected Function Put(Of T)(path As String, obj As T) As String
        Return Api.Put(path, obj, User)
    End Function

    Public Function Delete(path As String) As String
        Return Api.Delete(path, User)
    End Function

    Public ReadOnly Property DataSource As DatasourceSqlServer
        Get
            ' Assumes the catalog's data source is a SQL Server source; any other type makes the
            ' cast throw.
            Return DirectCast(Api.Catalog.DataSource, DatasourceSqlServer)
        End Get
    End Property

    Protected Property Api As ApiService

End Class
