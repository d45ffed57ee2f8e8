' Provides an SQL editor tab built on FileEditorBase, with a FileSQLViewModel as its DataContext
' and its SyntaxEditor set to the application's project. It raises events when the visible result
' row count or the tab's selection changes. It also chooses the SQL to run: either the selection,
' or the whole text without its YAML header.
Imports System.ComponentModel
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl.View
Public Class FileEditorSQL
    Inherits FileEditorBase
    'This control is a editor for files SQL
    'Siempre me envían read desde editor 
    'Nunca me crearán instancias sin read
    Public Event NumRegistrosVisiblesChanged As EventHandler
    ''' <summary>
    ''' Has the signature of a routed-event handler, so it can be attached to a control event and
    ''' re-raised as a plain event.
    ''' </summary>
    Private Sub RaiseNumRegistrosVisiblesChanged(sender As Object, e As RoutedEventArgs)
        RaiseEvent NumRegistrosVisiblesChanged(Me, EventArgs.Empty)
    End Sub

    Friend Function GetVisibleRowCount() As Integer
        Return TabsResultado.RowCount
    End Function

        Public Event IsSelectedChanged As EventHandler
    ''' <summary>
    ''' Runs the base handling first, then notifies IsSelectedChanged listeners.
    ''' </summary>
    Protected Overrides Sub OnIsSelectedChanged(oldValue As Boolean, newValue As Boolean)
        MyBase.OnIsSelectedChanged(oldValue, newValue)
        RaiseEvent IsSelectedChanged(Me, EventArgs.Empty)
    End Sub

    Public Overrides Sub Inicializar()
        InitializeComponent()
        Me.Editor = SyntaxEditor
    End Sub

#Region "Constructor"
    Public Sub New(read As DorsaVel.ReadFileOutput, app As App)
        MyBase.New(read, app)
        InitializeComponent()
        SyntaxEditor.Project = app.Proyecto
        Me.DataContext = New FileSQLViewModel(Me, read, app)
        BotonesAcciones = New RibbonAccionesEjecutarSQL(Me)
    End Sub
#End Region

#Region "Seleccion de Código"

    Public Function IsSomethingSelected() As Boolean
        Return Not SyntaxEditor.Selection.IsEmpty
    End Function

    ''' <summary>
    ''' An empty selection falls back to the whole text minus the YAML header, and Ctrl is then
    ''' ignored. With a selection and Ctrl held, "SELECT 1" becomes "BEGIN", "SELECT 1" and "END"
    ''' joined by CRLF.
    ''' </summary>
    Public Function GetSelectedCode() As SqlString
        Dim selectedCode = SyntaxEditor.Selection.SelectedText
        If selectedCode.IsNullOrEmpty Then
            selectedCode = SyntaxEditor.Text.RemoveYamlHeader
        ElseIf Device.IsControlKeyDown()
            selectedCode = String.Join(vbCrLf, "BEGIN", selectedCode, "END")
        End If
        ' The String is converted to SqlString on return.
        Return selectedCode
    End Function

#End Region

End Class
End Namespace
