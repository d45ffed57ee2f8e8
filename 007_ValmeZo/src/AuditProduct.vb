''' <summary>
''' Plain data holder for a product release: names, descriptions, release mode, update and setup
''' locations, version, and optional release and expiration dates.
''' </summary>
Public Class AuditProduct
    Property ReleaseName As String
    Property ProductDescription As String
    Property ReleaseDescription As String 
    Property ReleaseMode As String
    Property UpdateUrl As String
    ''' <summary>
    ''' Release Date
    ''' </summary>
    Property [Date] As Date?
    Property ExpirationDate As Date?
    Property Version As String
    Property SetupName As String
    Property SetupUri As String
End Class
