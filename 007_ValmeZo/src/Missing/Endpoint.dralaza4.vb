Imports Sydadex.Sql

Partial Public Class Endpoint

    ''' <summary>
    ''' The variables declared on the endpoint (name, data type and the expression of its value), as
    ''' DorsaVel's endpoint panel edits them (the older API ENDPOINT form held them too).
    ''' </summary>
    Public Property Variables As IEnumerable(Of SqlVariable)

End Class
