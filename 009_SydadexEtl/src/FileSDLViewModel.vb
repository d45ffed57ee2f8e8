' Backs a job file editor that offers SDL and SQL views of the same file. It saves only with the
' job extension, in the project's jobs directory. Before saving and before running, the SQL text
' is regenerated from the SDL object while the SDL view is selected, so the text matches the
' structured edit. Running strips the YAML header and passes the SQL and file name to the project
' for interactive execution.
Imports ValmeZo
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace Sydadex.Etl
Public Class FileSDLViewModel
    Inherits FileViewModel


    ''' <summary>
    ''' New files open in the SDL view.
    ''' </summary>
    Private _SelectedView As SDLEditorViews = SDLEditorViews.SDL
    Public Property SelectedView As SDLEditorViews
        Get
            Return Me._SelectedView
        End Get
        Set(value As SDLEditorViews)
            Me._SelectedView = value
            Me.RaisePropertyChanged(NameOf(SelectedView))
        End Set
    End Property

    Private Editor As FileEditorSDL
    Public Sub New(editor As FileEditorSDL, read As ReadFileOutput, app As App)
        MyBase.New(editor, read, app)
        Me.Editor = editor
    End Sub

    Protected Overrides Function Extensions() As IEnumerable(Of FileExtensions)
        Return {DefaultExtension()}
    End Function

    Protected Overrides Function DefaultExtension() As FileExtensions
        Return FileExtensions.job
    End Function

    Protected Overrides Function DefaultDirectory() As IO.DirectoryInfo
        Return Me.Project.JobsDirectory
    End Function

    Protected Overrides Sub BeforeSave()
        ' Ensures the saved text reflects SDL edits.
        Me.UpdateSQLIfShould()
    End Sub

    Private _ExecuteCommand As Comando = New Comando(AddressOf Execute)
    Public ReadOnly Property ExecuteCommand As Comando
        Get
            Return Me._ExecuteCommand
        End Get
    End Property
    Private Sub Execute()
        Me.UpdateSQLIfShould()
        ' The YAML header is stripped so only the body is sent for execution.
        Dim sql As String = Me.Texto.RemoveYamlHeader
        Dim cmd As New Common.ExecuteSydadexEtlCodeAction(sql, Me.Nombre)
        Me.Project.ExecuteInteractive(cmd)
    End Sub


    Private _ShowSQLCommand As Comando = New Comando(AddressOf ShowSQL)
    Public ReadOnly Property ShowSQLCommand As Comando
        Get
            Return Me._ShowSQLCommand
        End Get
    End Property
    Private Sub ShowSQL()
        ' Switching views raises PropertyChanged so the editor can show the SQL.
        Me.SelectedView = SDLEditorViews.SQL
    End Sub

    Private Sub UpdateSQLIfShould()
        ' In the SQL view the text is left as typed, so direct SQL edits are not overwritten.
        If Me.SelectedView = SDLEditorViews.SDL Then
            Me.Editor.SDLEditor.UpdateSQLFromSDLObject()
        End If
    End Sub
End Class
End Namespace
