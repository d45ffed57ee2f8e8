' Builds a diagnostics panel with tabs for runtime, user, document and server details, each
' pre-serialized to JSON in the constructor. It also checks the installed files against a signed
' manifest and manages the Excel add-in LoadBehavior registry value. Reading DirectoryContent
' lazily loads the manifest, and the constructor turns its entries into FileHashViewModels that
' each hash their file once. The requested view is kept until Loaded, then applied and announced.
' The copy commands read the cached strings, and the Show overloads fetch the current document's
' info and open the panel.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Sql
Imports Microsoft.VisualBasic

Imports System.ComponentModel
Imports System.IO
Imports System.Text
Namespace Paneles
Public Class PanelEnvironmentInformation

    Inherits PanelBase

    ''' <summary>
    ''' Each shared command opens a new panel preselected on its view.
    ''' </summary>
    Public Shared ShowRuntimeCommand As New Comando(Sub() Show(PanelEnvironmentInformationViews.Runtime))

    Public Shared ShowUserCommand As New Comando(Sub() Show(PanelEnvironmentInformationViews.User))

    Public Shared ShowDocumentCommand As New Comando(Sub() Show(PanelEnvironmentInformationViews.Document))

    Public Shared ShowServerCommand As New Comando(Sub() Show(PanelEnvironmentInformationViews.Server))

    Public Property SelectedView As PanelEnvironmentInformationViews

    Public ReadOnly Property RuntimeInfo As String

    Public ReadOnly Property CurrentUserInfo As String

    Public ReadOnly Property DocumentInfo As String

    Public ReadOnly Property ServerInfo As String

    Public ReadOnly Property QuanoRexRegistryKeyExists As Boolean
        Get
            Return RegisterKey(Of ExcelAddInRegistryKey).Exists
        End Get
    End Property

    Public Property QuanoRexWellDefined As Boolean
        Get
            Return ExcelAddinRegistryIsWellDefined()
        End Get
        Set(value As Boolean)
            ' 3 is the only value ExcelAddinRegistryIsWellDefined accepts, so checking the box
            ' writes 3 and unchecking it writes 2.
            Dim behavior As Integer = If(value, 3, 2)
            Try
                ExcelAddInRegistryKey.LoadBehavior = behavior
            Catch ex As Exception
                UserInteraction.Box(ValmeZo.Language.Literals.CouldNotChangeRegistryValue, ex)
            End Try
            ' The notification is raised even after a failed write, so the binding re-reads the
            ' real registry value instead of keeping the checkbox state.
            DataContext.NotifyPropertyChanged(NameOf(QuanoRexWellDefined))
        End Set
    End Property

    Public ReadOnly Property InstallationFiles As IEnumerable(Of FileHashViewModel)

    Public ReadOnly Property Description As String
        Get
            Return DirectoryContent.Description
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            ' An empty file list counts as invalid. Otherwise every file must be Valid, so three
            ' files with one BadHash give False.
            If InstallationFiles.Count > 0 Then
                Return InstallationFiles.ToList.TrueForAll(Function(f) f.IsValid)
            End If
            Return False
        End Get
    End Property

    Private _DirectoryContent As DirectoryContent
    Public ReadOnly Property DirectoryContent As DirectoryContent
        Get
            ' The manifest is resolved once and cached. A deserialized manifest is used only if it
            ' is also signed. Otherwise non-production builds list the folder's own content, and
            ' production builds get an empty content whose Description explains the failure.
            If _DirectoryContent Is Nothing Then
                Dim f = EntryAssembly.Directory?.Combine($"{EntryAssembly.Name}.files")

                Dim d = f.TryCronoDeserialize(Of DirectoryContent)
                If d IsNot Nothing AndAlso f.IsSqlSigned Then
                    _DirectoryContent = d

                ElseIf Not EntryAssembly.IsProduction Then
                    _DirectoryContent = New DirectoryContent(f.Directory) With {
                        .Description = ValmeZo.Language.Literals.DeveloperMode
                    }

                ElseIf Not f.Exists OrElse f.IsSqlSigned Then
                    _DirectoryContent = New DirectoryContent() With {
                        .Description = ValmeZo.Language.Literals.IncorrectInstallation
                    }

                Else
                    _DirectoryContent = New DirectoryContent() With {
                        .Description = ValmeZo.Language.Literals.IncorrectFileFormat
                    }

                End If
            End If

            Return _DirectoryContent
        End Get
    End Property

    Public Sub New(document As DocumentInfo, selectedView As PanelEnvironmentInformationViews)
        MyBase.New(ValmeZo.Language.Literals.EnvironmentInformation)

        InitializeComponent()

        ' SelectedView is only set in OnLoaded, which raises change notifications so the bindings
        ' pick the view up.
        _DefaultView = selectedView

        _RuntimeInfo = (New RuntimeInfo).JsonSerialize
        _CurrentUserInfo = (New CurrentUserInfo).JsonSerialize
        ' The known subclasses are cast first, so JsonSerialize runs on the concrete type. With no
        ' document, TypeOf is False and the ?. gives Nothing.
        _DocumentInfo = If(TypeOf document Is AnalysisDocumentInfo, document.Cast(Of AnalysisDocumentInfo).JsonSerialize,
                        If(TypeOf document Is MetadataDocumentInfo, document.Cast(Of MetadataDocumentInfo).JsonSerialize,
                        document?.JsonSerialize))
        _ServerInfo = document?.ServerInfo

        ' This first read of DirectoryContent triggers the lazy load. ToList makes every file's
        ' existence, version and hash check run once, here.
        _InstallationFiles = (From f In DirectoryContent.Files Select New FileHashViewModel(f)).ToList

        StartSize = New System.Windows.Size(670, 500)

        DataContext = New Clon(Me)

        AcceptIconVisible = False
        MostrarBtnCancelar = False

    End Sub

    Private _DefaultView As PanelEnvironmentInformationViews

    Private Sub OnLoaded() Handles MyBase.Loaded

        SelectedView = _DefaultView

        NotifySomePropertiesMightHaveChanged(Me)

    End Sub

#Region "Copy To Clipboard"

    ''' <summary>
    ''' The Installation view has no text to copy, so Copy is disabled there.
    ''' </summary>
    Public Property CopyCommand As New Comando(AddressOf Copy, Function() SelectedView <> PanelEnvironmentInformationViews.Installation)
    Public Property CopyAllCommand As New Comando(AddressOf CopyAll)

    Private Sub Copy()
        Dim text As String = Nothing
        ' Any view not matched here leaves text as Nothing.
        If SelectedView = PanelEnvironmentInformationViews.Runtime Then
            text = RuntimeInfo
        ElseIf SelectedView = PanelEnvironmentInformationViews.User Then
            text = CurrentUserInfo
        ElseIf SelectedView = PanelEnvironmentInformationViews.Document Then
            text = DocumentInfo
        ElseIf SelectedView = PanelEnvironmentInformationViews.Server Then
            text = ServerInfo
        End If
        SystemClipboard.Copy(text, ValmeZo.Language.Literals.TheTextHasBeenCopiedToClipboard)
    End Sub

    Private Sub CopyAll()
        Dim sb As New StringBuilder

        ' Runtime and user sections are always included. Document and server sections are added
        ' only when they have text.
        sb.AppendLine(EmptyLine(Underlined(ValmeZo.Language.Literals.EnvironmentInformation), 1))
        sb.AppendLine(EmptyLine(RuntimeInfo, 2))

        sb.AppendLine(EmptyLine(Underlined(ValmeZo.Language.Literals.UserInformation), 1))
        sb.AppendLine(EmptyLine(CurrentUserInfo, 2))

        If DocumentInfo.IsNotNullOrEmpty Then
            sb.AppendLine(EmptyLine(Underlined(ValmeZo.Language.Literals.DocumentInformation), 1))
            sb.AppendLine(EmptyLine(DocumentInfo, 2))
        End If

        If ServerInfo.IsNotNullOrEmpty Then
            sb.AppendLine(EmptyLine(Underlined(ValmeZo.Language.Literals.ServerInformation), 1))
            sb.AppendLine(EmptyLine(ServerInfo, 2))
        End If

        SystemClipboard.Copy(sb.ToString, ValmeZo.Language.Literals.TheTextHasBeenCopiedToClipboard)

    End Sub

#End Region

#Region "Excel Registry"

    Private Shared Function ExcelAddinRegistryIsWellDefined() As Boolean
        Return ExcelAddInRegistryKey.LoadBehavior = 3
    End Function

    ''' <summary>
    ''' Writes only when the value is not already 3. A failed write is reported to the user and not
    ''' rethrown.
    ''' </summary>
    Public Shared Sub EnsureExcelAddinRegistry()
        If Not ExcelAddinRegistryIsWellDefined() Then
            Try
                ExcelAddInRegistryKey.LoadBehavior = 3
            Catch ex As Exception
                UserInteraction.Box(ValmeZo.Language.Literals.CouldNotChangeRegistryValue, ex)
            End Try
        End If
    End Sub

#End Region

#Region "Show"

    Public Shared Sub Show()
        Show(PanelEnvironmentInformationViews.Runtime)
    End Sub

    Public Shared Sub Show(view As PanelEnvironmentInformationViews)
        ' The panel always reflects the document that is current when it is opened.
        Dim info = CronoApplication.Current.GetDocumentInfo
        VentanaBase.MostrarVentana(New PanelEnvironmentInformation(info, view))
    End Sub

#End Region

#Region "FileHashViewModel"

    ''' <summary>
    ''' The Description attributes supply the localized text that StatusDescription shows.
    ''' </summary>
    Public Enum FileHashStatus

        <Sql.Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.Correct))>
        Valid

        <Sql.Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.TheFileDoesNotExists))>
        NotExists

        <Sql.Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.TheFileDoesNotHaveTheExpectedVersion))>
        BadVersion

        <Sql.Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.TheFileIsNotAsExpected))>
        BadHash

    End Enum

    Public Class FileHashViewModel

        Inherits ViewModel(Of FileHash)

        <ModelProperty> Public Property Name As String
        <ModelProperty> Public Property Version As String
        Public Property Status As FileHashStatus

        Public Sub New(fileHash As FileHash)
            MyBase.New(fileHash, False)

            Name = fileHash.Name
            Version = fileHash.Version

            ' Manifest names are resolved relative to the entry assembly's folder.
            Dim file As FileInfo = EntryAssembly.Directory.Combine(Name)

            ' The checks stop at the first failure: missing, then version, then MD5. A file that
            ' is present with the right version but a different hash becomes BadHash.
            If Not file.Exists Then
                Status = FileHashStatus.NotExists
            ElseIf Not Model.Version.EsIgualA(file.FileVersion) Then
                Status = FileHashStatus.BadVersion
            ElseIf Model.Hash <> file.Md5Hash() Then
                Status = FileHashStatus.BadHash
            Else
                Status = FileHashStatus.Valid
            End If

        End Sub

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Status = FileHashStatus.Valid
            End Get
        End Property

        Public ReadOnly Property StatusDescription As String
            Get
                Return Status.DescriptionAttribute
            End Get
        End Property

    End Class

#End Region

End Class
End Namespace
