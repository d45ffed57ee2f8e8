' Publishes status updates read from Excel tables to Buffer profiles. After one request to the
' profiles endpoint, it runs one BufferProfileAction per configured profile through the engine.
' Those child actions call back into GetServiceUri, ExcelFile, Driver and Test on this instance.
Imports System.IO
Imports Crono
Imports ValmeZo
Imports ValmeZo.ExtensionesDeUri
Imports Sydadex.Sql

<SDL("PUBLISH BUFFER")>
<Category("Web services")>
Public Class BufferAction
    Inherits EngineAction

    Public Property Test As Boolean = False
    Public Property AccessToken As String
    Public Property Driver As String = "{Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)}"
    Public Property ExcelFile As FileInfo
    Public Property Profiles As IEnumerable(Of BufferProfile)

    Public Overrides Sub Invoke(engine As EngineContext)

        If ExcelFile Is Nothing Then Throw New NullReferenceException(Language.Literals.ItIsNeededInformExcelFile)
        If Profiles Is Nothing Then Throw New NullReferenceException(Language.Literals.ItIsNeededToInformProfilesList)

        Logger.WriteLine(Language.Literals.VerifyingAccessToken)
        ' The response is discarded, and the request runs once before any profile is processed.
        GetServiceUri("1/profiles.json", Logger).DownloadString(0)

        For Each Profile In Profiles
            If Profile Is Nothing Then Throw New NullReferenceException(Language.Literals.NullProfileOrBadlyDefined)
            engine.Execute(New BufferProfileAction(Me, Profile))
        Next

    End Sub

    Friend Function GetServiceUri(serviceName As String, logger As Logger) As Uri
        Dim result = BufferApiUri.CombineUrl($"{serviceName}?access_token={AccessToken}&pretty=true")
        ' The logger may be Nothing, and then nothing is written.
        logger?.WriteLine(result.ToString)
        Return result
    End Function

    ''' <summary>
    ''' When the BUFFER_API_URL environment variable is set, it replaces the default base address
    ''' for every service call.
    ''' </summary>
    Dim BufferApiUri As New Uri(If(Environment.GetEnvironmentVariable("BUFFER_API_URL"), "https://api.bufferapp.com"))

End Class
