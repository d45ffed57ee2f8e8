' Shows a dialog that lists the installed app-* version folders and lets the user start one of
' them instead of the running build. The constructor loads the list before it builds the binding
' context. Each folder becomes an InstalledVersionViewModel that reads that folder's UPDATES file.
' The start command launches that version's executable only when the view model allows it, then
' closes the panel.
Imports ValmeZo
Imports Sydadex.Sql
Imports DevExpress.Xpf.Ribbon
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Namespace Paneles
Public Class PanelEmergencyStart
    Inherits PanelBase

    Public Property SelectedView As PanelEmergencyStartViews
    Public Property InstalledVersions As IEnumerable(Of InstalledVersionViewModel)

    ''' <summary>
    ''' Reads and writes the shared configuration directly, and saves on every set, so toggling the
    ''' binding persists the choice at once.
    ''' </summary>
    Public Property AutoUpdate As Boolean
        Get
            Return Config.Common.AutoUpdate
        End Get
        Set(value As Boolean)
            Config.Common.AutoUpdate = value
            Config.Common.Save()
        End Set
    End Property

    ''' <summary>
    ''' The constructor is private, so Show is the only way to open the panel as a centered modal
    ''' window.
    ''' </summary>
    Private Sub New()
        MyBase.New(ValmeZo.Language.Literals.EmergencyStart)
        InitializeComponent()
        LoadInstalledVersions()

        DataContext = New Clon(Me)

        AcceptIconVisible = False
        MostrarBtnCancelar = False

    End Sub

    Private Sub LoadInstalledVersions()

        Dim inst = New List(Of InstalledVersionViewModel)
        ' Folders without a readable UPDATES file end up with UpdateInfo Nothing and are left out
        ' of the list.
        For Each v In CronoDirectories.SquirrelRoot.GetDirectories("app-*")
            Dim i = New InstalledVersionViewModel(v)
            If i.UpdateInfo IsNot Nothing Then
                inst.Add(i)
            End If
        Next

        ' Newest version first. The query is deferred and is not materialized here.
        InstalledVersions = inst.OrderByDescending(Function(installed) installed.UpdateInfo?.Version)

    End Sub

    Public ReadOnly Property StartInstalledVersionCommand As New Comando(AddressOf StartInstalledVersion)

    Private Sub StartInstalledVersion(updateInfo As InstalledVersionViewModel)
        ' A Nothing argument makes the condition Nothing, which If treats as False, so nothing
        ' starts and the panel stays open.
        If updateInfo?.IsAllowedVersion Then
            updateInfo?.ExeFile.Start()
            Me.Close()
        End If
    End Sub

    Public Shared Sub Show()
        Dim p = VentanaBase.Create(New PanelEmergencyStart())
        p.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen
        p.ShowDialog
    End Sub

#Region "InstalledVersionViewModel"

    Public Class InstalledVersionViewModel

        Public ReadOnly Property Name As String
            Get
                Return UpdateInfo?.Name
            End Get
        End Property

        Public ReadOnly Property PublicationDate As String
            Get
                Return UpdateInfo?.PublicationDate.ToLocalDateString
            End Get
        End Property

        Public ReadOnly Property IsAllowedVersion As Boolean
            Get
                ' The checks short-circuit in this order. The version that is currently running is
                ' excluded, so the user can only switch to a different one.
                Return UpdateInfo IsNot Nothing _
                    AndAlso ExeFile IsNot Nothing _
                    AndAlso ExeFile.ExistsNow() _
                    AndAlso Not EntryAssembly.CurrentVersion.IsEqualVersion(UpdateInfo.Version)
            End Get
        End Property

        Public ReadOnly Property UpdateInfoFile As FileInfo
        Public ReadOnly Property ExeFile As FileInfo
        Public ReadOnly Property UpdateInfo As UpdateInfo
        Private ReadOnly InstallDirectory As DirectoryInfo

        ''' <summary>
        ''' UpdateInfoFile is always set. ExeFile stays Nothing when the UPDATES file cannot be
        ''' deserialized.
        ''' </summary>
        Public Sub New(installDir As DirectoryInfo)
            InstallDirectory = installDir
            _UpdateInfoFile = InstallDirectory.Combine("UPDATES")
            _UpdateInfo = UpdateInfoFile.TryCronoDeserialize(Of UpdateInfo)()
            If UpdateInfo IsNot Nothing Then
                ' The executable is expected inside the version folder and is named after that
                ' folder's parent directory, with the exe extension.
                _ExeFile = InstallDirectory.Combine(InstallDirectory.Parent.Name, FileExtensions.exe)
            End If
        End Sub

    End Class

#End Region

End Class
End Namespace
