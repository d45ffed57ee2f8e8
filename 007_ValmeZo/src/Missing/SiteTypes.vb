''' <summary>
''' Kinds of site a server binding serves.
''' </summary>
Public Enum SiteTypes
    LocalSite
    WebSite
    JsonApi
    SydadexWeb
    CatalogsServerSite
    BellaLinServer
End Enum
