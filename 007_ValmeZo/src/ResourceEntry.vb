' Maps one embedded resource key to the relative file path it is copied to.
Imports Sydadex.Sql

<SDL("RESOURCE ENTRY")>
Public Class ResourceEntry

    Public Property ResourceName As String

    Public Property Path As String

End Class
