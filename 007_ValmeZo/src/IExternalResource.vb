' An external resource identified only by its file location.
Imports Sydadex.Sql

<SDL("EXTERNAL RESOURCE")>
Public Interface IExternalResource

    Property Location As FileLocation

End Interface
