Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql

''' <summary>
''' Snapshot of process and machine details. Every initializer runs when an instance is created, so
''' the values describe that moment.
''' </summary>
Public Class RuntimeInfo

    Public Property ComputerName As String = Device.ComputerName

    Public Property RuntimeEnvironment As String = EntryAssembly.RuntimeEnvironment.ToString

    Public Property OSFullName As String = Device.OSFullName

    Public Property ApplicationName As String = EntryAssembly.Product.DescriptionAttribute

    Public Property ApplicationVersion As String = EntryAssembly.VersionDisplayString

    Public Property PublicationDate As Date = EntryAssembly.PublicationDate

    ''' <summary>
    ''' If the fallback is used, the property holds Date.MinValue, because Nothing converts to the
    ''' default Date.
    ''' </summary>
    Public Property ExpirationDate As Date = [Try](Function() EntryAssembly.VersionExpirationDate, Nothing)

    Public Property IsTesting As Boolean = CurrentDomain.IsTesting

    Public Property IsDevelopment As Boolean = EntryAssembly.IsDevelopment

    ''' <summary>
    ''' Obtiene el código de dispositivo de usuario que lanzó la instancia del programa 
    ''' actual.
    ''' </summary>
    Public Property UserDeviceCode As Integer = [Try](Function() Device.UserDeviceCode, 0)

    ''' <summary>
    ''' Obtiene un identificador Guid del dispositivo Windows
    ''' </summary>
    Public Property DeviceGuid As String = [Try](Function() Device.DeviceGuid, Nothing)

    ''' <summary>
    ''' Dominio de windows
    ''' </summary>
    Public Property Domain As String = Environment.UserDomainName

    ''' <summary>
    ''' Obtiene si el dispositivo está iniciado por el sistema y no por un usuario. Por 
    ''' ejemplo, se puede ejecutar desde una constrab programada etc.
    ''' </summary>
    Public Property IsWindowsSystemAccount As Boolean = CurrentProcess.IsWindowsSystemAccount

    ''' <summary>
    ''' Usuario en el que ha iniciado la sesión de Windows.
    ''' </summary>
    Public Property Username As String = Device.UserName

    Public Property WindowsUserName As String = CurrentDomain.WindowsUserName

    ''' <summary>
    ''' System.Environment.Is64BitProcess
    ''' </summary>
    Public Property Is64BitProcess As Boolean = Environment.Is64BitProcess

    Public Property NetCoreVersion As String = Device.NetCoreVersion.ToString

    Public Property FrameworkDescription As String = Device.FrameworkDescription

    Public Property OsPlatform As String = Device.OsPlatform.ToString

    Public Property IsUnix As Boolean = Device.IsUnix

    Public Property EntryAssemby As String = EntryAssembly.AssemblyName

    Public Property EntryAssembyVersion As String = EntryAssembly.VersionDisplayString

    Public Property RenreVoVersion As String = CurrentDomain.RenreVoVersion.ToString

    ''' <summary>
    ''' Nothing when no configuration directory is available.
    ''' </summary>
    Public Property ConfigurationDirectory As String = SydadexDirectories.ConfigurationDirectory?.ToString

    Public Property TimeZoneIanaCode As String = Device.IanaCode

    Public Property TimeZone As String = TimeZoneInfo.Local.DisplayName

    ''' <summary>
    ''' Read separately from DateTimeOffset, so the two can differ by a few ticks. Only
    ''' DateTimeOffset keeps the UTC offset.
    ''' </summary>
    Public Property [DateTime] As Date = Date.Now

    Public Property DateTimeOffset As DateTimeOffset? = System.DateTimeOffset.Now

    ''' <summary>
    ''' Memoria total usada por el sistema.
    ''' </summary>
    Public Property MemoryInMb As Double = Device.MemoryInMb

    ''' <summary>
    ''' Same unit as MemoryInMb, so the two can be compared directly.
    ''' </summary>
    Public Property PeakMemoryInMb As Double = Device.PeakMemoryInMb

    Public Property CurrentCulture As String = Globalization.CultureInfo.CurrentCulture.ToString

    ''' <summary>
    ''' Takes a fresh snapshot on every call and returns it as JSON.
    ''' </summary>
    Public Shared Function Info() As String

        Dim oInfo = New RuntimeInfo
        Return oInfo.JsonSerialize()

    End Function

End Class
