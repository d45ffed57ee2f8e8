''' <summary>
''' Adds to ISaveable a published flag, publication location and details, and a location-change
''' event.
''' </summary>
Public Interface IPublicable
    Inherits ISaveable

    Property IsPublished() As Boolean

    Property PublicationLocation() As IFileLocation

    Property PublicationInfo() As IPublicationInfo

    Event PublicationLocationChanged As EventHandler

End Interface
