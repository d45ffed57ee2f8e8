' Edits a CultureInfo property without any dialog, since ShowEditor returns Nothing. Values are
' set only through commands that assign the invariant culture or the current UI culture, or
' through Clear. The culture's DisplayName is shown as text.
Imports System.Globalization
Imports ValmeZo.Language

Namespace Controls

    Public Class CultureInfoPropertyEditor
        Inherits PropertyEditor(Of CultureInfo)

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
            Return Nothing
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {SetInvariantCommand, SetUICommand, ClearCommand}
        End Function

        ''' <summary>
        ''' These field initializers run once per editor instance, so each caption is formatted from
        ''' the culture's display name when the editor is built.
        ''' </summary>
        Private SetInvariantCommand As New Comando(String.Format(Literals.SetParameter, CultureInfo.InvariantCulture.DisplayName), Sub() SetValue(CultureInfo.InvariantCulture), Nothing)
        Private SetUICommand As New Comando(String.Format(Literals.SetParameter, CultureInfo.CurrentUICulture.DisplayName), Sub() SetValue(CultureInfo.CurrentUICulture), Nothing)

        Public Overrides Function DisplayText() As String
            ' The null-conditional access makes an unset property show no text instead of failing.
            Return Value?.DisplayName
        End Function
    End Class

End Namespace
