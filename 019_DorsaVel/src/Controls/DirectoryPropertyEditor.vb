' Edits a DirectoryInfo property through a folder-selection dialog titled with a localized prompt
' and opened at the current directory. Cancelling leaves the result equal to the existing value.
' Double-click and the Edit command both go through EditValue, Clear resets the value, and the
' full path is displayed.
Imports System.IO
Imports System.Windows
Imports ValmeZo
Imports ValmeZo.Language

Namespace Controls

    Public Class DirectoryPropertyEditor
        Inherits PropertyEditor(Of DirectoryInfo)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        Public Overrides Function ShowEditor(t As Type) As Object
            Dim options As New SelectFolderDialogOptions With {
                                                 .Title = Literals.SelectADirectory,
                                                 .InitialDirectory = Value
                                                 }
            ' The dialog is parented to the window found for the last non-null entry in the
            ' application's window list, so it opens over the most recent window.
            options.CallingWindow = Window.GetWindow(CronoApplication.Current?.Windows.LastNotNull())
            Dim dlg = SelectFolderDialog.SelectFolder(options)
            ' A Nothing result means no folder was chosen; returning Value keeps the existing
            ' directory instead of clearing it.
            If dlg Is Nothing Then
                Return Value
            End If
            Return dlg
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            EditValue()
        End Sub

        Public Overrides Function DisplayText() As String
            Return Value?.FullName
        End Function

    End Class

End Namespace
