Imports Sydadex.Sql

Public Class AnonymousConnectionsNotAllowedException
    Inherits SydadexException
    Public Sub New()
        MyBase.New(Language.Literals.AnonymousConnectionsNotAllowed)
    End Sub

    ''' <summary>
    ''' The declared return type is the base class, so one handler catches both cases; Sydadex
    ''' mode yields the more specific subtype.
    ''' </summary>
    Public Shared Function CreateSpecific(authMode As SydadexAuthenticationMode) As AnonymousConnectionsNotAllowedException
        If authMode = SydadexAuthenticationMode.Sydadex Then
            Return New SydadexAuthenticationNeededException
        Else
            Return New AnonymousConnectionsNotAllowedException
        End If
    End Function

End Class

''' <summary>
''' Declares no constructor, so it carries the same message as its base.
''' </summary>
Public Class SydadexAuthenticationNeededException
    Inherits AnonymousConnectionsNotAllowedException
End Class
