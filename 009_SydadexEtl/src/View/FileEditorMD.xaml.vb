' Provides the Markdown editor tab. Inicializar, run by the base constructor, points Editor at
' MarkdownEditor. The constructor then gives the editor the project and sets a FileMDViewModel as
' DataContext.
Imports Alternet.Editor.Wpf
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Controls
Imports DevExpress.Xpf.Editors

Namespace Sydadex.Etl.View
    Partial Public Class FileEditorMD
        Inherits FileEditorBase

        Public Overrides Sub Inicializar()
            InitializeComponent()
            Editor = MarkdownEditor
        End Sub

        Public Sub New(read As Wpf.ReadFileOutput, app As App)
            MyBase.New(read, app)
            InitializeComponent()
            MarkdownEditor.Project = app.Proyecto
            DataContext = New FileMDViewModel(Me, read, app)
            BotonesAcciones = New RibbonAccionesEjectuarMD(Me)
        End Sub

    End Class
End Namespace
