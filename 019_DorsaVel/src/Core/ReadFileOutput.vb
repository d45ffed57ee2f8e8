Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' A file read for an editor tab: its text, decrypted when it is encrypted with the password kept for it in the
''' project's PasswordManager, else with the one the user gives (then kept). IsCorrectlyRead is False when the text
''' could not be had (no password given, or a wrong one). Same rules as Proyecto.ReadSqlFile.
''' </summary>
Public Class ReadFileOutput

    Public ReadOnly Property File As FileInfo
    Public ReadOnly Property Content As String
    Public ReadOnly Property IsEncrypted As Boolean
    Public ReadOnly Property Password As String
    Public ReadOnly Property IsCorrectlyRead As Boolean

    Public Sub New(file As FileInfo, passwordManager As PasswordManager)
        _File = file
        Dim location = file.ToFileLocation
        Dim text = file.ReadAllText
        If Not text.IsEncrypted Then
            SetContent(text, Nothing)
            Return
        End If
        _IsEncrypted = True
        Dim joined = text.RemoveYamlJoinAllLines
        If joined.IsEncryptedWithoutPassword Then
            SetContent(joined.Decrypt(), Nothing)
            Return
        End If
        Dim kept = passwordManager?.GetPassword(location)
        If kept IsNot Nothing AndAlso SetContent(joined.TryDecrypt(kept.Password), kept.Password) Then Return
        Dim asked = Paneles.PanelPasswordField.Show(New Paneles.PanelPasswordFieldOptions With {
                                                      .WindowTitle = ValmeZo.Language.Literals.DocumentPassword,
                                                      .Information = ValmeZo.Language.Literals.ThisDocumentIsProtectedWithPassword})
        If asked.IsAccepted AndAlso SetContent(joined.TryDecrypt(asked.Value), asked.Value) Then
            passwordManager?.AddOrUpdatePassword(location, asked.Value)
        End If
    End Sub

    Private Function SetContent(text As String, password As String) As Boolean
        If text Is Nothing Then Return False
        _Content = text
        _Password = password
        _IsCorrectlyRead = True
        Return True
    End Function

End Class
