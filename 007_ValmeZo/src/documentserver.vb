' Holds the settings of one document server, which is either a plain directory location or a
' server reached by URI, and keeps its catalog and report definitions up to date. Refresh calls
' branch on the location type: plain locations build the definitions straight from the directory,
' and URI servers first fetch an info document whose catalog and report URLs are then
' deserialized. Info documents are cached in a dictionary shared by all instances and keyed by
' info address. Each successful refresh stamps its time and raises Updated; the Save variants then
' persist the shared configuration. Instances can be serialized, encrypted and restored.
Imports Sydadex.Sql

''' <summary>Configuraciones de un servidor de documentos.</summary>
Public Class DocumentServer

    Implements IDocumentServer

    ''' <summary>Localización del directorio de un servidor de documentos.</summary>
    Private _DirectoryLocation As IDirectoryLocation

    ''' <summary>Modo de visualización para servidores SydadexServer.</summary>
    Private _DisplayModeCatalogs As ServerFilesDisplayMode

    ''' <summary>Modo de visualización para servidores SydadexServer.</summary>
    Private _DisplayModeReports As ServerFilesDisplayMode

    ''' <summary>
    ''' Shared across all instances and keyed by the address built in SydadexServerInfoAddress, so
    ''' two servers with the same URI reuse one fetched info document.
    ''' </summary>
    Private Shared ReadOnly SydadexServers As New System.Collections.Concurrent.ConcurrentDictionary(Of String, ValmeZo.SydadexServerAnalysisInfo)

    ''' <summary>Localización del directorio.</summary>
    Public Property Location() As String Implements IDocumentServer.Location
        Get
            ' The null-conditional makes the getter return Nothing when no location is set,
            ' instead of throwing.
            Return Me.DirectoryLocation?.Localizator
        End Get
        Set(value As String)
            ' Uses the Try conversion, unlike Verify, which uses ToDirectoryLocation and rejects a
            ' Nothing result.
            Me.DirectoryLocation = value.TryToDirectoryLocation
        End Set
    End Property

    ''' <summary>Localización del directorio del servidor de documentos.</summary>
    Public Property DirectoryLocation() As Common.IDirectoryLocation
        Get
            Return Me._DirectoryLocation
        End Get
        Set(value As Common.IDirectoryLocation)
            Me._DirectoryLocation = value
        End Set
    End Property

    ''' <summary>Modo de visualización de catálogos para servidores SydadexServer.</summary>
    Public Property DisplayModeCatalogs() As ServerFilesDisplayMode Implements IDocumentServer.DisplayModeCatalogs
        Get
            Return Me._DisplayModeCatalogs
        End Get
        Set(value As ServerFilesDisplayMode)
            Me._DisplayModeCatalogs = value
        End Set
    End Property

    ''' <summary>Modo de visualización de listados para servidores SydadexServer.</summary>
    Public Property DisplayModeReports() As ServerFilesDisplayMode Implements IDocumentServer.DisplayModeReports
        Get
            Return Me._DisplayModeReports
        End Get
        Set(value As ServerFilesDisplayMode)
            Me._DisplayModeReports = value
        End Set
    End Property

    Public Property LastTimeCatalogsUpdated() As DateTime? Implements IDocumentServer.LastTimeCatalogsUpdated
        Get
            Return Me._LastTimeCatalogsUpdated
        End Get
        Set(value As DateTime?)
            Me._LastTimeCatalogsUpdated = value
        End Set
    End Property
    Private _LastTimeCatalogsUpdated As DateTime?

    Public Property LastTimeReportsUpdated() As DateTime? Implements IDocumentServer.LastTimeReportsUpdated
        Get
            Return Me._LastTimeReportsUpdated
        End Get
        Set(value As DateTime?)
            Me._LastTimeReportsUpdated = value
        End Set
    End Property
    Private _LastTimeReportsUpdated As DateTime?

    Public ReadOnly Property NeedCatalogsToBeUpdated As Boolean
        Get
            ' With no recorded update this is always True; otherwise it is True only when Duration
            ' of the stored time gives more than 7 total days.
            If Me.LastTimeCatalogsUpdated.HasValue Then Return Me.LastTimeCatalogsUpdated.Value.Duration.TotalDays > 7
            Return True
        End Get
    End Property

    Public ReadOnly Property NeedReportsToBeUpdated As Boolean
        Get
            If Me.LastTimeReportsUpdated.HasValue Then Return Me.LastTimeReportsUpdated.Value.Duration.TotalDays > 7
            Return True
        End Get
    End Property

    ''' <summary>Devuelve el icono de 16x16 del componente.</summary>
    Public ReadOnly Property Icon16 As Images16
        Get
            ' Demo wins over the type check, so a demo server shows the unknown-server icon even
            ' though its location is a URI.
            If Me.IsDemo Then
                Return Images16.ServerUnknown
            ElseIf Me.IsSydadexServer Then
                Return Images16.Server
            Else
                Return Me.DirectoryLocation.Icon16
            End If
        End Get
    End Property

    ''' <summary>Devuelve el icono de 32x32 del componente.</summary>
    Public ReadOnly Property Icon32 As Images32
        Get
            If Me.IsDemo Then
                Return Images32.ServerUnknown
            ElseIf Me.IsSydadexServer Then
                Return Images32.Server
            Else
                Return Me.DirectoryLocation.Icon32
            End If
        End Get
    End Property

    ''' <summary>Devuelve el tipo de servidor documental.</summary>
    Public ReadOnly Property DocumentServerType() As DocumentServerType
        Get
            ' Only a URI location counts as a server; every other location kind is a plain
            ' directory location.
            If Me.DirectoryLocation.IsUriLocation Then Return DocumentServerType.Server
            Return DocumentServerType.Location
        End Get
    End Property

    ''' <summary>Devuelve True si el servidor es de tipo SydadexSever.</summary>
    Public ReadOnly Property IsSydadexServer() As Boolean
        Get
            Return Me.DocumentServerType = DocumentServerType.Server
        End Get
    End Property

    ''' <summary>Indica si un servidor permite la publicación de informes.</summary>
    Public ReadOnly Property AllowFilePublication() As Boolean Implements IDocumentServer.AllowFilePublication
        Get
            ' Publication is refused for URI servers and allowed only for plain locations that
            ' report Amazon or GitHub storage.
            Return Not Me.IsSydadexServer AndAlso (Me.DirectoryLocation.IsAmazon OrElse Me.DirectoryLocation.IsGitHub)
        End Get
    End Property

    ''' <summary>Descripción del servidor de documentos.</summary>
    Public ReadOnly Property Description As String
        Get
            Return Me.DirectoryLocation.Localizator
        End Get
    End Property

    ''' <summary>Nombre del servidor de documentos.</summary>
    Public Property Name() As String Implements IDocumentServer.Name

    Public Property Catalogs() As CatalogDefinition

    Public Property Reports() As ReportDefinition Implements IDocumentServer.Reports

    Public Property IsDemo As Boolean Implements IDocumentServer.IsDemo

    Public Event Updated As EventHandler

    Public Sub RaiseUpdated()
        RaiseEvent Updated(Me, EventArgs.Empty)
    End Sub

    Public Sub RefreshCatalogsDefinitions()
        If Me.IsSydadexServer Then
            Me.RefreshSydadexServerItems(DocumentServerItemKind.Catalog)
        Else
            ' For a plain location the definition is built directly from the directory, with its
            ' name cleared.
            Me.Catalogs = New CatalogDefinition(Me.DirectoryLocation) With {.Name = Nothing}
            Me.LastTimeCatalogsUpdated = Date.Now
            Me.RaiseUpdated()
        End If
    End Sub

    Public Sub RefreshReportsDefinitions()
        If Me.IsSydadexServer Then
            Me.RefreshSydadexServerItems(DocumentServerItemKind.Report)
        Else
            Me.Reports = New ReportDefinition(Me.DirectoryLocation) With {.Name = Nothing}
            Me.LastTimeReportsUpdated = Date.Now
            Me.RaiseUpdated()
        End If
    End Sub

    Private Sub RefreshSydadexServerItems(itemKind As DocumentServerItemKind)
        ' Passes True so the cached info is bypassed and the server is queried again.
        Dim sydadexServer As ValmeZo.SydadexServerAnalysisInfo = Me.GetSydadexServer(True)
        ' When no info comes back, nothing changes: no definitions, timestamps or Updated event.
        If sydadexServer IsNot Nothing Then
            ' The local name is overwritten only when the server supplies one.
            If sydadexServer.Name IsNot Nothing Then Me.Name = sydadexServer.Name
            If itemKind = DocumentServerItemKind.Catalog Then
                Me.Catalogs = sydadexServer.CatalogsUrl.SydadexDeserialize(Of CatalogDefinition)
                Me.LastTimeCatalogsUpdated = Date.Now
            Else
                Me.Reports = sydadexServer.ReportsUrl.SydadexDeserialize(Of ReportDefinition)
                Me.LastTimeReportsUpdated = Date.Now
            End If
            Me.RaiseUpdated()
        End If
    End Sub

    ''' <summary>Verifica una dirección localizadora.</summary>
    ''' <param name="location">Localización del directorio del servidor.</param>
    Public Shared Function Verify(location As String) As ExecutionResult(Of DocumentServer)
        Try
            Dim dirLoc As Common.IDirectoryLocation = location.ToDirectoryLocation()
            ' Throwing here, inside the Try, turns an invalid location into the failure result
            ' below rather than an escaping exception.
            If dirLoc Is Nothing Then Throw New SydadexException(String.Format(Language.Literals.ParameterBetweenQuotesIsNotAValidLocation, location))

            Dim docServer As New DocumentServer() With {
                .DirectoryLocation = dirLoc
            }
            ' Any refresh failure, such as an unreachable server or a version check, also lands in
            ' the Catch and becomes a failed result.
            docServer.RefreshCatalogsAndReports()
            Return New ExecutionResult(Of DocumentServer)(Language.Literals.TheConnectionToSydadexServerHasBeenEstablishedSuccessfully, docServer)
        Catch ex As Exception
            Return New ExecutionResult(Of DocumentServer)(Language.Literals.TheConnectionToTheServerHasFailed, ex)
        End Try
    End Function

    ''' <summary>Refresca los ficheros del servidor de informes.</summary>
    Public Sub RefreshCatalogsAndReports()
        Me.RefreshCatalogsDefinitions()
        Me.RefreshReportsDefinitions()
    End Sub

    ''' <summary>Refresca los ficheros del servidor de informes.</summary>
    ''' <param name="itemKind">Tipo de elementos a refrescar.</param>
    Public Sub RefreshServerItems(itemKind As DocumentServerItemKind)
        If itemKind = DocumentServerItemKind.Catalog Then
            Me.RefreshCatalogsDefinitions()
        Else
            Me.RefreshReportsDefinitions()
        End If
    End Sub

    ''' <summary>Refresca los ficheros del servidor de informes.</summary>
    Public Sub RefreshServerItemsAndSave(itemKind As DocumentServerItemKind)
        Me.RefreshServerItems(itemKind)
        ' Persists the shared configuration after the refresh, in the calling thread.
        Config.Common.Save()
    End Sub

    Public Function GetFiles() As IEnumerable(Of Common.FileLocation)
        Return Me.DirectoryLocation.GetFilesAllDirectories
    End Function

    Public Shared Function DemoServer() As DocumentServer
        Try
            Dim server As New DocumentServer() With {
                .IsDemo = True,
                .DirectoryLocation = Common.SydadexServerAnalysisInfo.DemoServerUri.ToDirectoryLocation
            }
            server.Name = "DEMO"
            ' The outer Catch covers only building the instance; the refresh is passed to
            ' CoreModule.Try.
            CoreModule.Try(
                Sub()
                    server.RefreshCatalogsAndReports()
                End Sub)
            Return server
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ContainsCatalog(def As Common.ICatalogDefinition) As Boolean
        ' If Catalogs is Nothing the whole chain yields Nothing, so the result is False; matching
        ' is by Localizator only.
        Return Me.Catalogs?.AllCatalogs.EmptyIfNull.Where(Function(c) c.Localizator = def.Localizator).FirstOrDefault IsNot Nothing
    End Function

    Public Function ContainsReport(def As Common.IReportDefinition) As Boolean
        Return Me.Reports?.AllReports.EmptyIfNull.Where(Function(c) c.Localizator = def.Localizator).FirstOrDefault IsNot Nothing
    End Function

    Public Function UpdateServerConfigurationIfNeeded(server As Common.DocumentServer) As Boolean
        If server Is Nothing Then Return False
        ' Configurations match when the Location strings are equal, so only a changed location
        ' triggers an update.
        If Me.HasSameConfiguration(server) Then Return False
        Me.DirectoryLocation = server.DirectoryLocation
        ' Clearing both definitions makes the next refresh reload them from the new location.
        Me.Reports = Nothing
        Me.Catalogs = Nothing
        Return True
    End Function

    Public Function HasSameConfiguration(server As Common.DocumentServer) As Boolean
        Return Me.Location = server.Location
    End Function

    Public Function Encrypt() As String
        ' Serializes the whole instance first, so Decrypt can rebuild it with the matching
        ' deserializer.
        Return Me.SydadexSerialize.Encrypt
    End Function

    Public Shared Function Decrypt(encrypted As String) As DocumentServer
        ' Each stage returns Nothing on failure: empty input, failed decryption, or a string that
        ' doesn't deserialize.
        If encrypted.IsNullOrEmpty Then Return Nothing
        Dim decrypted As String = encrypted.TryDecrypt
        If decrypted Is Nothing Then Return Nothing
        Return decrypted.TrySydadexDeserialize(Of DocumentServer)
    End Function

    Public Function GetSydadexServer() As ValmeZo.SydadexServerAnalysisInfo
        ' Passes False, so a cached info document is returned when one exists for this address.
        Return Me.GetSydadexServer(False)
    End Function

    Public Function SydadexServerInfoAddress() As String
        ' Plain locations have no info address, so Nothing is returned and no exception is raised.
        If Me.IsSydadexServer = False Then Return Nothing
        Dim uriLocation As Common.UriLocation = Me.DirectoryLocation.TryCast(Of Common.UriLocation)
        If uriLocation Is Nothing Then Throw New SydadexException(Language.Literals.ServerUrlNotSpecified)
        Dim address As String = uriLocation?.Uri.ToString
        ' Strips a trailing "/info" (5 characters) so it is not doubled. Trace: an address ending
        ' "api/info" becomes "api", and then "api/info" again; one ending "api/" is trimmed to
        ' "api" and also becomes "api/info".
        address = If(address.EndsWith("/info"), address.Substring(0, address.Length - 5), address)
        address = String.Concat(address.TrimEnd("/"c), "/info")
        Return address
    End Function

    Public Function GetSydadexServer(forceUpdate As Boolean) As ValmeZo.SydadexServerAnalysisInfo
        Dim serverAdress As String = Me.SydadexServerInfoAddress()
        ' A cached entry is used only when no forced update is asked for; otherwise the info
        ' document is fetched again.
        If Not forceUpdate AndAlso SydadexServers.ContainsKey(serverAdress) Then
            Return SydadexServers(serverAdress)
        Else
            Dim analysisInfo = serverAdress.ToUri.SydadexDeserialize(Of ValmeZo.SydadexServerAnalysisInfo)()
            If analysisInfo IsNot Nothing Then
                ' The version check runs before caching, so info that fails it throws and is never
                ' stored.
                EntryAssembly.CheckSupportedVersion(analysisInfo.BellaLinMinimumSupportedVersion)
                ' Only non-Nothing results are cached; a failed fetch leaves any earlier entry in
                ' place.
                SydadexServers(serverAdress) = analysisInfo
            End If
            Return analysisInfo
        End If
    End Function

    Public Async Function RefreshServerItemsAndSaveAsync(itemKind As DocumentServerItemKind) As Task

        ' A round trip through the serializer gives an independent copy, so the background refresh
        ' does not touch this instance while it runs.
        Dim clone = Me.SydadexSerialize.SydadexDeserialize(Of DocumentServer)

        ' The network or directory work runs on a thread-pool thread; the clone's Updated event
        ' has none of this instance's handlers.
        Await Task.Run(Sub() clone.RefreshServerItems(itemKind))

        ' Copies the refreshed state back into this instance. Updated is then raised here so this
        ' instance's subscribers see the change, and the configuration is saved.
        clone.SydadexSerialize.SydadexDeserializeInto(Me)
        Me.RaiseUpdated()
        Config.Common.Save()

    End Function

End Class
