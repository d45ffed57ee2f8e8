Imports ValmeZo
Imports Sydadex.Sql

''' <summary>An endpoint of an API service: its route, the data it answers and its variables.</summary>
Public Class ApiEndpoint
    Implements IApiEndpoint

    Public Property Route As String Implements IApiEndpoint.Route
    Public Property Data As ApiData Implements IApiEndpoint.Data
    Public Property Variables As IEnumerable(Of ApiVariable) Implements IApiEndpoint.Variables
End Class

''' <summary>A variable of an endpoint: a name, its data type and the expression that gives its value.</summary>
Public Class ApiVariable
    Public Property Name As String
    Public Property DataType As String
    Public Property Expression As IExpression
End Class
