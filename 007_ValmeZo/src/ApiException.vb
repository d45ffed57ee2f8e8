' Exception types for catalog authorization and API routing failures, with ApiException as the
' abstract base of the routing ones.
Imports Sydadex.Sql

''' <summary>
''' Derives directly from SydadexException, so a handler catching ApiException does not catch it.
''' </summary>
Public Class CatalogNotAuthorizedException
    Inherits SydadexException
    Public Sub New()
        MyBase.New(Language.Literals.UnauthorizedAccessToTheCatalog)
    End Sub
End Class

Public MustInherit Class ApiException
    Inherits SydadexException
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub

End Class

Public Class MethodNotAllowedApiException
    Inherits ApiException
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The endpoint text is formatted into the localized message template.
    ''' </summary>
    Public Sub New(endpoint As String)
        MyBase.New(String.Format(Language.Literals.TheEndpointParameterDoesNotSupportThisMethod, endpoint))
    End Sub

End Class

Public Class MultipleRowsNotExpectedApiException
    Inherits ApiException
    Public Sub New()
        MyBase.New()
    End Sub
End Class

Public Class RouteNotFoundApiException
    Inherits ApiException
    Public Sub New()
        MyBase.New()
    End Sub
End Class
