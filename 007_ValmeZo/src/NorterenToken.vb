#Region " Imports "

Imports Sydadex.Sql

#End Region

''' <summary>
''' Holds the Norteren access token as plain text; setting it performs no check or trimming.
''' </summary>
Public Class NorterenToken
    Implements INorterenToken

#Region " Properties "

    Public Property Token As String Implements INorterenToken.Token

#End Region

End Class
