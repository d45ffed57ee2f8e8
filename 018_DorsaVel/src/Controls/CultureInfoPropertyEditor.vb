' Edits a CultureInfo property through commands rather than an editor panel. One command sets the
' invariant culture and another sets the current UI culture, and both sit beside the inherited
' clear command.
Imports System.Globalization
Imports System.Reflection
Imports ValmeZo
Imports ValmeZo.Language

Namespace Controls

Public Class CultureInfoPropertyEditor
    Inherits PropertyEditor(Of CultureInfo)

    ''' <summary>
    ''' The caption is formatted once, when the editor is built, from the SetParameter literal and
    ''' the culture's display name.
    ''' </summary>
    Public SetInvariantCommand As New Comando(String.Format(ValmeZo.Language.Literals.SetParameter, CultureInfo.InvariantCulture.DisplayName), Sub() SetValue(CultureInfo.InvariantCulture), Nothing)
    ''' <summary>
    ''' The caption takes CurrentUICulture's name at construction, but the lambda reads
    ''' CurrentUICulture again when it runs, so the two can differ if the UI culture changes in
    ''' between.
    ''' </summary>
    Public SetUICommand As New Comando(String.Format(ValmeZo.Language.Literals.SetParameter, CultureInfo.CurrentUICulture.DisplayName), Sub() SetValue(CultureInfo.CurrentUICulture), Nothing)


    Public Sub New(obj As Object)
        MyBase.New(obj)
    End Sub

    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
    End Sub

    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
    End Sub

    ''' <summary>
    ''' Returning Nothing opens no editor panel for this type.
    ''' </summary>
    Public Overrides Function ShowEditor(t As Type) As Object
        Return Nothing
    End Function

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {SetInvariantCommand, SetUICommand, ClearCommand}
    End Function

    Public Overrides Function DisplayText() As String
        ' An unset value displays as Nothing instead of throwing.
        Return Value?.DisplayName
    End Function

End Class

End Namespace
