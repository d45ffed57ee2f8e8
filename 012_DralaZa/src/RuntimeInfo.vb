' Captures a snapshot of the machine, the running application, the environment, the clock and the
' culture at the moment an instance is built, for serialization into diagnostics. The constructor
' fills every property at once, and the parameterless form leaves Licence empty. Building an
' instance also calls a remote time service, and the shared CurrentDate refreshed by that call is
' what SecondsDifference measures against.
Imports ValmeZo
Imports Sydadex.Sql

Public Class RuntimeInfo

    Public Property ComputerName As String
    Public Property RuntimeEnvironment As String
    Public Property OSFullName As String
    Public Property ApplicationName As String
    Public Property ApplicationVersion As String
    Public Property PublicationDate As Date
    Public Property ExpirationDate As Date
    Public Property IsTesting As Boolean
    Public Property IsDevelopment As Boolean
    Public Property UserDeviceCode As Integer
    Public Property DeviceGuid As String
    Public Property Domain As String
    Public Property Username As String
    Public Property WindowsUserName As String
    Public Property Is64BitProcess As Boolean
    Public Property NetCoreVersion As String
    Public Property FrameworkDescription As String
    Public Property OsPlatform As String
    Public Property IsUnix As Boolean
    Public Property EntryAssemby As String
    Public Property EntryAssembyVersion As String
    Public Property RenreVoVersion As String
    Public Property ConfigurationDirectory As String
    Public Property TimeZoneIanaCode As String
    Public Property TimeZone As String
    Public Property [DateTime] As DateTime
    Public Property [DateTimeOffset] As DateTimeOffset?
    Public Property WorldTimeApi As Date?
    ''' <summary>
    ''' Seconds by which the local clock, as read at the latest GetWorldTimeApi call, runs ahead of
    ''' the remote time, negative when behind. Example: local 10:00:05 against remote 10:00:00 gives
    ''' 5. Returns Nothing when there is no remote value or it is the minimum date.
    ''' </summary>
    Public ReadOnly Property SecondsDifference As Integer?
        Get
            If WorldTimeApi.HasValue AndAlso Not WorldTimeApi.Value.IsMinDate Then
                Return CInt(CurrentDate.Subtract(WorldTimeApi.Value).TotalSeconds)
            End If
        End Get
    End Property
    Public Property CurrentCulture As String
    Public Property Licence As Common.Licence

    Public Sub New()
        Me.New(includeLicence:=False)
    End Sub

    Public Sub New(includeLicence As Boolean)
        ComputerName = Device.ComputerName
        RuntimeEnvironment = EntryAssembly.RuntimeEnvironment.ToString
        OSFullName = Device.OSFullName
        ApplicationName = EntryAssembly.Product.DescriptionAttribute
        ApplicationVersion = EntryAssembly.VersionDisplayString
        PublicationDate = CommonResources.UpdateInfo.PublicationDate
        ExpirationDate = EntryAssembly.VersionExpirationDate
        IsTesting = CurrentDomain.IsTesting
        IsDevelopment = EntryAssembly.IsDevelopment
        UserDeviceCode = Device.UserDeviceCode
        DeviceGuid = Device.DeviceGuid
        Domain = Environment.UserDomainName
        Username = Device.UserName
        WindowsUserName = CurrentDomain.WindowsUserName
        Is64BitProcess = Environment.Is64BitProcess
        NetCoreVersion = Device.NetCoreVersion.ToString
        FrameworkDescription = Device.FrameworkDescription
        OsPlatform = Device.OsPlatform.ToString
        IsUnix = Device.IsUnix
        EntryAssemby = EntryAssembly.AssemblyName
        EntryAssembyVersion = EntryAssembly.VersionDisplayString
        RenreVoVersion = CurrentDomain.RenreVoVersion.ToString
        ConfigurationDirectory = SydadexDirectories.ConfigurationDirectory?.ToString
        TimeZoneIanaCode = Device.IanaCode
        TimeZone = TimeZoneInfo.Local.DisplayName
        DateTime = Date.Now
        DateTimeOffset = System.DateTimeOffset.Now
        ' Makes a network request during construction, so every new instance waits on it.
        WorldTimeApi = RuntimeInfo.GetWorldTimeApi
        CurrentCulture = Globalization.CultureInfo.CurrentCulture.ToString
        If includeLicence Then
            Licence = TalteTix.Licence
        End If
    End Sub

    ''' <summary>
    ''' Shared across all instances, so SecondsDifference on an older instance uses the time of the
    ''' most recent call rather than its own.
    ''' </summary>
    Private Shared CurrentDate As Date = Date.Now
    Public Shared Function GetWorldTimeApi() As Date?
        CurrentDate = Date.Now
        ' A base address taken from the environment must end with a slash, because the time zone
        ' path is appended to it directly.
        Dim Json = (If(Environment.GetEnvironmentVariable("WORLDTIME_API_URL"), "https://worldtimeapi.org/api/") & "timezone/Europe/Madrid").ToUri.TryDownloadString.TryToJsonElement
        ' Only the utc_datetime property is read, as a nullable Date.
        Dim Value = Json.TryGetPropertyIfExists(Of Date?)("utc_datetime")
        Return Value
    End Function

End Class
