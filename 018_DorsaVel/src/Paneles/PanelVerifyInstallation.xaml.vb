' Shows a window that checks installed files against a manifest stored beside the entry assembly
' and lets the user set the Excel add-in registry LoadBehavior to 3 or 2. DirectoryContent loads
' the manifest once and caches it. Files wraps each listed entry in a FileHashViewModel, whose
' constructor checks the file on disk, and IsValid combines the results. The window binds through
' a Clon wrapping the panel, which the registry setter uses to raise its change notification.
Imports ValmeZo
Imports ValmeZo.Language
Imports DralaZa
Imports Sydadex.Sql
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows

Namespace Paneles
Public Class PanelVerifyInstallation
    Inherits PanelBase

    Private Shared Function ExcelAddinRegistryIsWellDefined() As Boolean
        ' Only exactly 3 counts; any other value, including the 2 written when the option is
        ' cleared, does not.
        Return ExcelAddInRegistryKey.LoadBehavior = 3
    End Function

    Public Shared Sub Show()
        MostrarVentana(New PanelVerifyInstallation)
    End Sub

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
            ' True writes 3 and False writes 2. A failed write is reported, not thrown, and the
            ' notification still fires, so the binding re-reads the registry and shows the value
            ' actually stored.
            Dim n As Integer = If(value, 3, 2)
            Try
                ExcelAddInRegistryKey.LoadBehavior = n
            Catch ex As Exception
                UserInteraction.Box(Literals.CouldNotChangeRegistryValue, ex)
            End Try
            CType(DataContext, Clon).NotifyPropertyChanged(NameOf(QuanoRexWellDefined))
        End Set
    End Property

    Friend Sub New()
        MyBase.New(Literals.InstallationVerification)
        Me.InitializeComponent()
        StartSize = New Size(650, 330)
        ' The QuanoRexWellDefined setter casts DataContext to Clon, so it must stay a Clon.
        DataContext = New Clon(Me)
        Me.BtnAceptarSoloCierra = True
        Me.CerrarSinPreguntar = True
        Me.MostrarBtnCancelar = False

    End Sub

    Public ReadOnly Property Files As IEnumerable(Of FileHashViewModel)
        Get
            ' Not cached: each read builds fresh view models and re-checks every file, so IsValid,
            ' which reads Files twice, checks them twice.
            Return DirectoryContent.Files.Select(Function(f) New FileHashViewModel(f))
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return DirectoryContent.Description
        End Get
    End Property


    Public ReadOnly Property IsValid As Boolean
        Get
            ' An empty file list counts as invalid.
            Return Files.Count > 0 AndAlso Files.ToList.TrueForAll(Function(f) f.IsValid)
        End Get
    End Property


    ''' <summary>
    ''' Writes 3 only when the current value is not already 3; failures show a message box instead
    ''' of throwing.
    ''' </summary>
    Public Shared Sub EnsureExcelAddinRegistry()
        If Not ExcelAddinRegistryIsWellDefined() Then
            Try
                ExcelAddInRegistryKey.LoadBehavior = 3
            Catch ex As Exception
                UserInteraction.Box(Literals.CouldNotChangeRegistryValue, ex)
            End Try
        End If
    End Sub
    Private _DirectoryContent As DirectoryContent
    Public ReadOnly Property DirectoryContent As DirectoryContent
        Get
            ' Computed once per panel. The manifest is named after the entry assembly plus
            ' ".files" and is accepted only if it deserializes and IsSqlSigned holds.
            If _DirectoryContent Is Nothing Then
                Dim fileName = $"{EntryAssembly.Name}.files"
                Dim fiGestorCrono = EntryAssembly.Directory?.Combine(fileName)
                Dim dcGestorCrono = fiGestorCrono.TryCronoDeserialize(Of DirectoryContent)
                If dcGestorCrono IsNot Nothing AndAlso fiGestorCrono.IsSqlSigned Then
                    _DirectoryContent = dcGestorCrono
                Else
                    ' In production, a manifest that is missing or signed but unreadable is
                    ' reported as an incorrect installation, and an existing unsigned one as a bad
                    ' format. Outside production the directory itself is scanned and labelled as
                    ' developer mode.
                    If EntryAssembly.IsProduction Then
                        If fiGestorCrono.Exists = False OrElse fiGestorCrono.IsSqlSigned Then
                            _DirectoryContent = New DirectoryContent With {.Description = Literals.IncorrectInstallation}
                        Else
                            _DirectoryContent = New DirectoryContent With {.Description = Literals.IncorrectFileFormat}
                        End If
                    Else
                        _DirectoryContent = New DirectoryContent(fiGestorCrono.Directory) With {.Description = Literals.DeveloperMode}
                    End If
                End If
            End If
            Return _DirectoryContent
        End Get
    End Property

End Class

Public Class FileHashViewModel
    Inherits ViewModel(Of FileHash)

    <ModelProperty> Public Property Name As String
    <ModelProperty> Public Property Version As String
    Public Property Status As FileHashStatus
    ''' <summary>
    ''' Checks run in order and the first failure sets Status: missing file, then version mismatch
    ''' via EsIgualA, then MD5 mismatch. For example, a present file with the right version but
    ''' altered contents ends as BadHash.
    ''' </summary>
    Sub New(fileHash As FileHash)
        MyBase.New(fileHash, False)
        Name = fileHash.Name
        Version = fileHash.Version
        Dim fi = EntryAssembly.Directory.Combine(Name)
        If Not fi.Exists Then
            Status = FileHashStatus.NotExists
            Return
        End If

        If Not Model.Version.EsIgualA(fi.FileVersion) Then
            Status = FileHashStatus.BadVersion
            Return
        End If

        If Model.Hash <> fi.Md5Hash Then
            Status = FileHashStatus.BadHash
            Return
        End If

        Status = FileHashStatus.Valid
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

''' <summary>
''' Each member's Description names a Literals entry, which StatusDescription reads as the status
''' text.
''' </summary>
Public Enum FileHashStatus
    <Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.Correct))> Valid
    <Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.TheFileDoesNotExists))> NotExists
    <Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.TheFileDoesNotHaveTheExpectedVersion))> BadVersion
    <Description(GetType(ValmeZo.Language.Literals), NameOf(ValmeZo.Language.Literals.TheFileIsNotAsExpected))> BadHash
End Enum
End Namespace
