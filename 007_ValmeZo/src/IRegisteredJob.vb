' Named job bound to a file location, serialized under the REGISTERED FILE tag.
Imports Sydadex.Sql

<SDL("REGISTERED FILE", Sydadex.Sql.SerializationModes.Detailed)>
Public Interface IRegisteredJob

    Property Name As String
    Property File As FileLocation
End Interface
