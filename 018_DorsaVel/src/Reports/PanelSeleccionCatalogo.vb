' Lets the user pick a catalog from three sources: the catalogs published by the available
' document servers, a text-filtered list of recently used catalogs, or a local metadata file
' chosen in a file dialog. Every route (SelectedServer, DisplayCatalogPath,
' SelectedCatalogLocation, the file dialog) ends in CatalogDefinitionSeleccionado, which replaces
' the given definition with a server's own definition when their Localizator matches. On accept,
' GuardarCambios reads and deserializes the chosen catalog and exposes it through the
' IReadedCatalogInfo members. If Ctrl is held, it hands over to the new-cube command instead. The
' panel listens for server-list changes from construction until it is unloaded.
Imports System.Windows.Controls.Primitives
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel.Controles
Imports DorsaVel.Paneles
Imports DorsaVel.Controls
Imports System.Windows.Markup
Imports System.Windows.Controls
Imports System.Windows
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Reports
Partial Public Class PanelSeleccionCatalogo
    Inherits PanelBase
    Implements IReadedCatalogInfo


#Region "Filtro"

    ''' <summary>
    ''' The default view over the recent list, filtered by FilterRecent; the FilterText setter
    ''' dereferences it, so FilterText must not be set before the constructor creates it.
    ''' </summary>
    Dim RecentCollectionView As CollectionView

    Dim _FilterText As String

    Public Property FilterText As String
        Get
            Return _FilterText
        End Get
        Set(ByVal value As String)
            _FilterText = value
            ' Reapplies FilterRecent to every recent catalog, so the visible list follows each
            ' change of the text.
            RecentCollectionView.Refresh()
        End Set
    End Property

#End Region

#Region "Vistas"


    Dim _VistaSeleccionada As VistasSeleccionCatalogo

    Public Property VistaSeleccionada As VistasSeleccionCatalogo
        Get
            Return _VistaSeleccionada
        End Get
        Set(ByVal value As VistasSeleccionCatalogo)
            _VistaSeleccionada = value
            ' Before the panel is loaded the view is only stored; after that, switching to Local
            ' also clears the server, which clears the selected catalog.
            If IsLoaded Then
                If value = VistasSeleccionCatalogo.Local Then
                    SelectedServer = Nothing
                End If
            End If
        End Set
    End Property

#End Region

#Region "Servidores de documentos"

    Dim _DocumentServers As IEnumerable(Of DocumentServer)

    Public Property DocumentServers As IEnumerable(Of DocumentServer)
        Get
            Return _DocumentServers
        End Get
        Set(ByVal value As IEnumerable(Of DocumentServer))
            _DocumentServers = value
        End Set
    End Property

    Dim _CatalogosRecientes As IEnumerable(Of RecentCatalog)

    Public ReadOnly Property CatalogosRecientes As IEnumerable(Of RecentCatalog)
        Get
            Return _CatalogosRecientes
        End Get
    End Property

    Dim _SelectedServer As DocumentServer
    Public Property SelectedServer As DocumentServer
        Get
            Return _SelectedServer
        End Get
        Set(ByVal value As DocumentServer)
            ' Clearing the server sets Local only when the view is not already Local, so the
            ' VistaSeleccionada setter calling back here does not loop.
            If value IsNot Nothing Then
                VistaSeleccionada = VistasSeleccionCatalogo.Server
            Else
                If VistaSeleccionada <> VistasSeleccionCatalogo.Local Then
                    VistaSeleccionada = VistasSeleccionCatalogo.Local
                End If
            End If
            _SelectedServer = value
            ' The catalog choice is dropped on every assignment, even when the same server is set
            ' again.
            CatalogDefinitionSeleccionado = Nothing
        End Set
    End Property

    Public Property DisplayCatalogPath As String
        Get
            Return CatalogDefinitionSeleccionado?.Localizator
        End Get
        Set(value As String)
            ' Goes through SelectedCatalogLocation, so a typed path that equals a server catalog's
            ' path still resolves to that server's definition.
            SelectedCatalogLocation = value.ToFileLocation
        End Set
    End Property

    Public Property SelectedCatalogLocation As FileLocation
        Get
            Return CatalogDefinitionSeleccionado?.Location
        End Get
        Set(value As FileLocation)
            If value IsNot Nothing Then
                ' Wraps the bare location in a new definition; the CatalogDefinitionSeleccionado
                ' setter may swap it for a server's definition.
                CatalogDefinitionSeleccionado = New CatalogDefinition(value)
            Else
                CatalogDefinitionSeleccionado = Nothing
            End If
        End Set
    End Property

    Dim _SelectedCatalogDefinition As CatalogDefinition

    Public Property CatalogDefinitionSeleccionado As CatalogDefinition
        Get
            Return _SelectedCatalogDefinition
        End Get
        Set(ByVal value As CatalogDefinition)
            ' A definition published by a document server wins over the one passed in, so a local
            ' wrapper for the same path becomes the server's object; with no match, FirstNotNull
            ' keeps the passed value.
            If value IsNot Nothing Then
                Dim catFromCatPath = CatalogDefinitionFromCatalogPath(value.Localizator)
                value = {catFromCatPath, value}.FirstNotNull
            End If
            _SelectedCatalogDefinition = value
            ' The new-cube command can only run with a selection, so its enabled state is
            ' re-evaluated on every change.
            SelectNewCubeCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    Public Property CatalogGuidFilter As String

    Private ReadOnly SelectNewCubeCommand As Comando

    ''' <summary>
    ''' Searches servers in order and each server's catalogs in order, returning the first exact
    ''' Localizator match; an empty path or no match gives Nothing. With a non-empty path,
    ''' DocumentServers is iterated directly, so it must be set.
    ''' </summary>
    Private Function CatalogDefinitionFromCatalogPath(ByVal catPath As String) As CatalogDefinition
        If catPath.IsNotNullOrEmpty Then
            For Each ds In DocumentServers
                If ds.Catalogs IsNot Nothing Then
                    For Each cDef In ds.Catalogs.AllCatalogs
                        If cDef.Localizator = catPath Then
                            ' Items in AllCatalogs must be CatalogDefinition at runtime for this
                            ' cast.
                            Return DirectCast(cDef, CatalogDefinition)
                        End If
                    Next
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region

    Public Sub New()
        Me.New(Nothing, True, Nothing)
    End Sub

    Public Sub New(ByVal allowCubes As Boolean)
        Me.New(Nothing, allowCubes, Nothing)
    End Sub

    Public Sub New(ByVal catalogDefinition As CatalogDefinition, ByVal catalogGuid As String)
        Me.New(catalogDefinition, True, catalogGuid)
    End Sub

    Public Sub New(ByVal catalogPath As FileLocation, ByVal catalogGuid As String)
        ' A Nothing location gives a Nothing definition, so nothing is preselected.
        Me.New(catalogPath?.ToCatalogDefinition, True, catalogGuid)
    End Sub

    ''' <summary>
    ''' The catalogs of the document servers and the recently used ones (only those of the catalog
    ''' guid given, when one is given), the given catalog selected first. allowCubes enables the new
    ''' cube command (Ctrl on accept).
    ''' </summary>
    Public Sub New(ByVal catalogDefinition As CatalogDefinition, ByVal allowCubes As Boolean, ByVal catalogGuid As String)
        MyBase.New(ValmeZo.Language.Literals.SelectCatalog)
        InitializeComponent()
        CatalogGuidFilter = catalogGuid
        ' CanExecute captures allowCubes, so a panel built without cubes never enables the
        ' command.
        SelectNewCubeCommand = New Comando(Sub() SelectNewCube(), Function() allowCubes AndAlso CatalogDefinitionSeleccionado IsNot Nothing)
        SeleccionarLocalCommand = New Comando(Sub() SeleccionarLocal())
        ' Servers are loaded before the recent list because ShowInRecentList looks up server
        ' catalogs.
        RefreshDocumentServers()
        ' Keeps local recents and those remote ones no server publishes, limited to the catalog
        ' guid when one is given, newest first; ToList gives the collection view a fixed list.
        _CatalogosRecientes = RecentCatalog.RecentlyUsedCatalogs().
            Where(Function(rc) ShowInRecentList(rc) AndAlso (catalogGuid.IsNullOrEmpty OrElse catalogGuid.EsIgualA(rc.CatalogGuid))).
            OrderByDescending(Function(rc) rc.Date).ToList()
        RecentCollectionView = CType(CollectionViewSource.GetDefaultView(_CatalogosRecientes), CollectionView)
        RecentCollectionView.Filter = AddressOf FilterRecent
        ' The server is chosen before the definition is assigned because the SelectedServer setter
        ' clears the definition; the panel is not loaded yet, so the Server view is only stored
        ' here.
        If catalogDefinition IsNot Nothing Then
            SelectedServer = DocumentServers.EmptyIfNull().FirstOrDefault(Function(ds) ds.Catalogs IsNot Nothing AndAlso ds.Catalogs.AllCatalogs.Any(Function(c) c.Localizator = catalogDefinition.Localizator))
        End If
        CatalogDefinitionSeleccionado = catalogDefinition
        AddHandler Loaded, Sub() OnPanelLoaded()
        AddHandler Config.AvailableDocumentServersChanged, AddressOf OnAvailableDocumentServersChanged
        ' Removes the subscription on unload, so a closed panel no longer refreshes servers.
        AddHandler Unloaded, Sub() RemoveHandler Config.AvailableDocumentServersChanged, AddressOf OnAvailableDocumentServersChanged
        EstablecerViewModel(Me, False)
    End Sub

    Private Sub OnPanelLoaded()
        ' Reapplies the Server view after loading, because view changes made in the constructor
        ' skip the Local-clearing logic, then refreshes bindings.
        If SelectedServer IsNot Nothing Then
            VistaSeleccionada = VistasSeleccionCatalogo.Server
            Me.NotifySomePropertiesMightHaveChanged()
        End If
    End Sub

    Private Sub RefreshDocumentServers()
        DocumentServers = Config.AvailableDocumentServers
    End Sub

    ''' <summary>
    ''' Case-insensitive substring match on the path: filter "sales" keeps "C:\Data\Sales.metadata";
    ''' an empty filter keeps every item.
    ''' </summary>
    Private Function FilterRecent(ByVal recent As Object) As Boolean

        If FilterText.IsNullOrEmpty Then
            Return True
        Else
            Return (DirectCast(recent, RecentCatalog)).Location.Localizator.IndexOf(FilterText, StringComparison.OrdinalIgnoreCase) >= 0
        End If

    End Function

    ''' <summary>
    ''' Setting Cube makes GuardarCambios accept at once without reading the catalog.
    ''' </summary>
    Private Sub SelectNewCube()
        Dim newCube As New Cube()
        ' The command is enabled only with a selection, so the location exists; its clone must be
        ' a FileInfoLocation at runtime for this cast.
        newCube.SourceCatalogLocation = CType(SelectedCatalogLocation.SydadexClone, FileInfoLocation)
        Me.Cube = newCube
        Aceptar()
    End Sub

    Private Function ShowInRecentList(ByVal cr As RecentCatalog) As Boolean
        ' Remote recents already listed under a server are hidden so the same catalog does not
        ' appear twice.
        If cr.IsRemote = False Then Return True
        Return CatalogDefinitionFromCatalogPath(cr.Location.Localizator) Is Nothing
    End Function

    Public Property Cube As Cube

    Public Property Catalog As ICommonCatalog Implements IReadedCatalogInfo.Catalog

    Private Property CatalogString As String Implements IReadedCatalogInfo.CatalogString

    Public Overrides Function GuardarCambios() As Boolean


        ' Directories and an empty selection are rejected before anything is read.
        If CatalogDefinitionSeleccionado Is Nothing OrElse CatalogDefinitionSeleccionado.IsDirectory Then
            UserInteraction.Box(ValmeZo.Language.Literals.SelectACatalogWithWhichToBuildYourReport)
            Return False
        End If

        If Cube IsNot Nothing Then Return True


        ' Returns False so the panel stays open here; the command's own Aceptar accepts with the
        ' new cube.
        If (Device.IsControlKeyDown And (Cube Is Nothing)) Then
            SelectNewCubeCommand.Execute()
            Return False
        End If

        Dim objetoACargar As Object = Nothing

        ' Cleared first so a failed read never leaves the previous catalog's text exposed.
        CatalogString = Nothing

        Try


            ' Both the text and the deserialized object are assigned inside the long action, so
            ' they are read only after it returns.
            SydadexApplication.ExecuteLongAction(Sub()
                                                   CatalogString = CatalogDefinitionSeleccionado.ReadAllText
                                                   objetoACargar = CatalogString.SydadexDeserialize(Of Object)
                                               End Sub, Nothing)

        Catch ex As Exception
            CatalogString = Nothing
            Dim docEx = New ReadingCatalogException(ex, CatalogDefinitionSeleccionado.Location, CatalogDefinitionSeleccionado.FileName)
            ' If a sign-in gave new credentials, the whole check runs again from the
            ' start, including validating the selection.
            If docEx.SignInWithSydadexIfNeeded().SyncResult() Then
                Return Me.GuardarCambios()
            Else
                UserInteraction.Box(docEx)
                Return False
            End If
        End Try

        Try


            ' A successful read that yields Nothing means no catalog was found at that path.
            If objetoACargar Is Nothing Then

                UserInteraction.Box(ValmeZo.Language.Literals.NoCatalogFoundOnTheSpecifiedRoute)
                Return False

            Else

                If TypeOf objetoACargar Is ICommonCatalog Then

                    Catalog = DirectCast(objetoACargar, ICommonCatalog)

                    ' The catalog is trimmed to the business items the user may see before
                    ' anything else uses it.
                    Catalog.RemoveUnauthorizedBusinessItems()

                ElseIf TypeOf objetoACargar Is ICube Then
                    UserInteraction.Box(ValmeZo.Language.Literals.ReportsFromCubesAreNotYetAvailable)
                    Return False
                Else

                    UserInteraction.Box(String.Format(ValmeZo.Language.Literals.TheObjectTypeParameterBetweenQuotesNotValidSource, objetoACargar.GetType.FullName))
                    Return False

                End If
            End If


            Return True

        Catch ex As Exception
            UserInteraction.Box(ValmeZo.Language.Literals.ItWasNotPossibleToUseThisCatalog, ex)
            Return False
        End Try

    End Function

    Public Shared Function Show() As FileLocation
        Return Show(Nothing)
    End Function

    Public Shared Function Show(ByVal defaultSelectedPath As FileLocation) As FileLocation
        ' Cancelling returns the default path, so callers keep their previous value.
        Dim panelSeleccion = New PanelSeleccionCatalogo(defaultSelectedPath, Nothing)
        If VentanaBase.MostrarVentana(panelSeleccion) Then
            Return CType(panelSeleccion.SelectedCatalogLocation, FileLocation)
        Else
            Return defaultSelectedPath
        End If
    End Function

    Public Shared Function SelectCatalogDefinition() As CatalogDefinition
        Dim panelSeleccion = New PanelSeleccionCatalogo()
        ' Returns the definition as resolved, so it may be a server's definition rather than a new
        ' wrapper.
        If panelSeleccion.ShowDialog Then
            Return panelSeleccion.CatalogDefinitionSeleccionado
        Else
            Return Nothing
        End If
    End Function

    Dim _SeleccionarLocalCommand As Comando
    Public Property SeleccionarLocalCommand As Comando
        Get
            Return _SeleccionarLocalCommand
        End Get
        Set(value As Comando)
            _SeleccionarLocalCommand = value
        End Set
    End Property

    Public Sub SeleccionarLocal()

        Dim options As New OpenFileDialogOptions()
        options.Extensions = {FileExtensions.metadata}
        ' Only metadata files are offered; cancelling the dialog leaves the current selection
        ' untouched.
        Dim f = OpenFileDialog.SelectFile(options)
        If f IsNot Nothing Then
            SelectedCatalogLocation = New FileInfoLocation(f)
        End If

    End Sub

    Private Sub Catalogo_Open(ByVal serverItem As IFileDefinition)
        ' The clicked item is ignored; the current selection is what gets opened.
        Catalogo_Open()
    End Sub

    Private Sub Catalogo_Open()
        ' Opening with nothing selected does nothing instead of accepting an empty dialog.
        If CatalogDefinitionSeleccionado IsNot Nothing Then Aceptar()
    End Sub

    Private Sub OnAvailableDocumentServersChanged()
        ' Reloads the server list and refreshes bindings when the configured servers change.
        Me.RefreshDocumentServers()
        Me.NotifySomePropertiesMightHaveChanged()
    End Sub

End Class
End Namespace
