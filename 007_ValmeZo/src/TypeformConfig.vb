' Stores the Typeform token, serialized with the encryption attribute, together with an optional
' data connection in the TypeformToken file. Read falls back to an empty config when the file
' yields nothing, and Save overwrites the whole file.
Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql
Imports Sydadex.Sql.CronoViews

Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.Json.Serialization
Imports System.Net.Mail
Imports Microsoft.IdentityModel.Tokens

Imports ValmeZo.Language

<SDL("TYPEFORM CONFIG")>
Public Class TypeformConfig
    <SerializeEncryptedAttrribute()>
    Public Property Token As String

    Public Property Connection As IDataSource

    Public Function IsConnectionAccesible() As Boolean
        ' Returns False when no connection is set, without testing it.
        Return Connection IsNot Nothing AndAlso Connection.IsCorrectConnection
    End Function

    Public Shared Function Read() As TypeformConfig
        Dim ret = Files.TypeformToken.TryCronoDeserialize(Of TypeformConfig)()
        If ret Is Nothing Then
            ret = New TypeformConfig()
        End If
        Return ret
    End Function

    Public Sub Save()
        Files.TypeformToken.WriteText(Me.CronoSerialize())
    End Sub

End Class
