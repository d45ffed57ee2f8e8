' Holds shared constants for text-node labels, a user-agent value and a header name, plus a shared
' NetworkCredential dictionary that starts as Nothing.
Imports System.Net

Public MustInherit Class Globals
    Implements IStatic

    Public Const TextWord = "Text"
    Public Const TextNodeWord = "text node"
    Public Const SydadexUserAgent = "Sydadex"
    Public Const SydadexExceptionHeader = "X-SydadexWebException"

    Public Shared CredentialsProvider As StringDictionary(Of NetworkCredential)

    Protected Sub New()
    End Sub

End Class
