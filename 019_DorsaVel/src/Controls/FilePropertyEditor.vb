' Edits a FileInfo property with an open-file dialog that starts in the current file's directory.
' A confirmed choice becomes a new FileInfo, and cancelling returns the existing value.
' Double-click and Edit both run EditValue, Clear resets it, and the full path is shown.
Imports System.IO

Namespace Controls

    Public Class FilePropertyEditor
        Inherits PropertyEditor(Of FileInfo)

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
            Dim dlg = OpenFileDialog.CreateNew(New OpenFileDialogOptions With {
                                                 .InitialDirectory = Value?.Directory
                                                 })
            ' Only a confirmed selection replaces the value; any other dialog result falls through
            ' to return Value unchanged.
            If dlg.ShowDialog Then
                Return New FileInfo(dlg.FileName)
            End If
            Return Value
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
