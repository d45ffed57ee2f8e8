' A route error either carries a ready message or formats one from the text of the route or
' segment being rejected.
Imports ValmeZo.Language
Public Class RouteException : Inherits Sql.CronoException

    Public Sub New(msg As String)
        MyBase.New(msg)
    End Sub

    Public Sub New(r As RouteString)
        MyBase.New(Literals.BadRouteDefinitionColonParameter.ToFormatDotNet(r.ToString))
    End Sub
    Public Sub New(s As RouteSegment)
        MyBase.New(Literals.BadSegmentDefinitionColonParameter.ToFormatDotNet(s.ToString))
    End Sub
End Class
