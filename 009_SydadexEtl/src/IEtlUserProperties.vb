' Declares the ETL user settings: the base user properties over EtlRecentProject, plus a
' replacement list and an application configuration.
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl
    <SDL("ETL USER PROPERTIES")>
    <ObsoleteName("USER PROPERTIES")>
    Public Interface IEtlUserProperties : Inherits IUserProperties(Of EtlRecentProject)
        <ObsoleteName("Variables")> Property Replacements As List(Of Replacement)
        Property Configuration As AppConfiguration
    End Interface
End Namespace
