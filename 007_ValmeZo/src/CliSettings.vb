' Holds CLI settings stored as JSON with kebab-case lowercase names. AutoUpdate defaults to True,
' and a missing file or null result yields defaults. Unrecognized keys are kept in
' OtherProperties, so Save writes them back.
Imports System.Text.Json
Imports System.Text.Json.Serialization

<JsonNamingPolicy("KebabCaseLower")>
Public Class CliSettings
    Public Sub New()
        AutoUpdate = True
    End Sub

    Public Property AutoUpdate As Boolean
    Public Property LastUpdateCheck As Date?
    Public Property LastAvailableVersion As String

    <JsonExtensionData>
    Public Property OtherProperties As Dictionary(Of String, JsonElement)

    Public Shared Function Load(file As IO.FileInfo) As CliSettings
        If Not file.Exists Then
            Return New CliSettings
        End If

        Return If(file.JsonDeserialize(Of CliSettings), New CliSettings)
    End Function

    Public Sub Save(file As IO.FileInfo)
        file.CreateDirectoryAndWriteText(JsonSerializeOf(Me.GetType, Me))
    End Sub
End Class
