' Edits an ApiService kept in a file, inside a panel that also opens the project's session
' declarations. ShowDialog loads the service from the file, or starts a blank one if the file is
' absent, and shows the panel. When the window reports acceptance, it serializes the service back
' to the same file. The Save command writes it mid-edit after validation passes.
Imports System.IO
Imports System.Windows
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl.View
Public Class PanelApiServiceEditor
    Inherits PanelBase

    Public ReadOnly Property HasSessionDeclarations As Boolean
        Get
            Return Project.HasSessionDeclarations
        End Get
    End Property

'   Propiedades
    Public ReadOnly Property ApiService As ApiService
    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property File As FileInfo

    Public Sub New(apiService As ApiService, file As FileInfo, p As Proyecto)
        MyBase.New(ValmeZo.Language.Literals.ApiService)
        ' Backing fields are set before InitializeComponent so the properties already hold values
        ' when the markup is built.
        _ApiService = apiService
        _File = file
        _Project = p
        InitializeComponent()
        Me.StartSize = New Size(1000, 600)
        Me.AcceptIconVisible = False
        MyBase.EstablecerViewModel(apiService, False)
    End Sub

    Public ReadOnly Property EditSessionDeclarationsCommand As New Comando(
        Sub() ExtensionesDeProyecto.EditSessionDeclarations(Project)
    )

    Public ReadOnly Property SaveComand As New Comando(AddressOf Save)

    Private Sub Save()
        If Me.GuardarCambios() Then
            Me.File.WriteText(Me.ApiService.SydadexSerialize)
        End If
    End Sub

    Public Overrides Function GuardarCambios() As Boolean
        ' AndAlso skips the base save when the editor's validation fails, so Save then writes
        ' nothing.
        Return Me.ApiServiceEditor.ValidateAllAndShowResult AndAlso MyBase.GuardarCambios()
    End Function

    Public Overrides Sub OnClose()
        MyBase.OnClose()
        ' The editor is disposed only after base closing logic has run.
        Me.ApiServiceEditor.Dispose()
    End Sub

'   SHOW DIALOG
    Public Shared Function ShowDialog(file As FileInfo, p As Proyecto) As Boolean
        Dim c As ApiService
        If file.ExistsNow Then
            c = file.SydadexDeserialize(Of ApiService)()
        Else
            c = New ApiService
        End If
        Dim panel As New PanelApiServiceEditor(c, file, p)
        ' Returns False without writing when the window is not accepted.
        If VentanaBase.MostrarVentana(panel) Then
            file.WriteText(c.SydadexSerialize())
            Return True
        End If
        Return False
    End Function
End Class
End Namespace
