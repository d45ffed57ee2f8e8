Imports Sydadex.Sql

''' <summary>
''' What the API service reads off a request besides its path and method: the user, the filter
''' object, the path variables, the body as a dictionary and the queries it ran.
''' </summary>
Partial Public Class ApiRequest

    Public Sub New(path As String, user As AuthenticatedUser)
        Me.New(path)
        Me.User = user
    End Sub

    Public Property User As AuthenticatedUser
    Public Property Filter As Object
    Public Property Variables As New List(Of ISqlVariable)
    Public Property ExecutedQueries As New List(Of RenreVoExecutionRequest)

    Public ReadOnly Property MethodAndPath As String
        Get
            Return $"{Method?.Method} {Path}"
        End Get
    End Property

    ''' <summary>
    ''' The JSON object of the body, its values as plain .NET values.
    ''' </summary>
    Public ReadOnly Property BodyDictionary As ObjectDictionary
        Get
            Dim json = Me.PayLoad
            If json.ValueKind <> Text.Json.JsonValueKind.Object Then Return Nothing
            Dim result As New ObjectDictionary
            For Each p In json.EnumerateObject
                result(p.Name) = PlainValue(p.Value)
            Next
            Return result
        End Get
    End Property

    Private Shared Function PlainValue(e As Text.Json.JsonElement) As Object
        Select Case e.ValueKind
            Case Text.Json.JsonValueKind.String
                Return e.GetString
            Case Text.Json.JsonValueKind.Number
                Dim l As Long
                If e.TryGetInt64(l) Then Return l
                Return e.GetDecimal
            Case Text.Json.JsonValueKind.True
                Return True
            Case Text.Json.JsonValueKind.False
                Return False
            Case Text.Json.JsonValueKind.Null, Text.Json.JsonValueKind.Undefined
                Return Nothing
            Case Else
                Return e.GetRawText
        End Select
    End Function
End Class
