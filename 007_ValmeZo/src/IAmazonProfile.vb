' Amazon credentials given as a named profile together with its region.
Imports Sydadex.Sql

<SDL("AMAZON PROFILE")>
Public Interface IAmazonProfile
    Inherits IAmazonCredentials

    Property Region As String

End Interface
