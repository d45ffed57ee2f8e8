Imports System.Net.Http
Imports Sydadex.Sql

''' <summary>
''' A node of a catalog's API tree (ApiResource): its path, the methods it allows and the data it serves.
''' </summary>
Public Interface IApiResource
    Property Path As String
    Property Description As String
    Property DefaultValue As String
    Property AllowGET As Boolean
    Property AllowPOST As Boolean
    Property PostToParent As Boolean
    Property AllowPUT As Boolean
    Property AllowDELETE As Boolean
    Property Items As IEnumerable(Of IApiResource)
    Property Authorizations As IEnumerable(Of IAuthorization)
    Property Table As String
    Property Data As IApiData
    Sub Initialize()
    ReadOnly Property FullPath As String
    ReadOnly Property SamplePath As String
    Function Pattern() As String
    ReadOnly Property AllowedMethods As IEnumerable(Of HttpMethod)
End Interface
