' Edits an ICronoConsulta query property. A double-click or the edit command opens the query
' editor panel with the editor's engine context. A separate command sends the node's connection
' and the query's RenreVo result to a values panel. That command is enabled only while a value
' exists and is refreshed on every value change.
Imports System.Reflection
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Namespace Controls

Public Class ICronoConsultaPropertyEditor
    Inherits PropertyEditor(Of ICronoConsulta)

    ''' <summary>
    ''' Node and Value are read when the command runs, not when the field is initialized.
    ''' </summary>
    Public ShowValuesCommand As New Comando(literals.ShowValues, Sub() Paneles.PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo()), Function() Value IsNot Nothing)

    Public Sub New(obj As Object)
        MyBase.New(obj)
    End Sub
    Public Sub New(obj As Object, node As InstanceNode)
        MyBase.New(obj, node)
    End Sub
    Public Sub New(prop As PropertyInfo, obj As Object, node As InstanceNode)
        MyBase.New(prop, obj, node)
    End Sub

    Public Overrides Function ShowEditor(t As Type) As Object
        Return Paneles.PanelEditorRenreVo.EditQuery(Me.Value, EngineContext)
    End Function

    Public Overrides Function Commands() As IEnumerable(Of Comando)
        Return {EditCommand, ShowValuesCommand, ClearCommand}
    End Function

    Public Overrides Sub OnDoubleClick()
        EditValue()
    End Sub

    Protected Overrides Sub RaiseValueChanged()
        MyBase.RaiseValueChanged()
        ShowValuesCommand.RaiseCanExecuteChanged()
    End Sub
    Public Overrides Function DisplayText() As String
        ' The SQL is collapsed to one line; an unset value yields Nothing.
        Dim t = Value?.SQL.EnUnaLinea()
        ' For example, a 61-character line becomes its first 50 characters, trimmed, plus "...",
        ' while a 60-character line is returned whole.
        If t IsNot Nothing AndAlso t.Length > 60 Then
            Return t.Left(50).Trim & "..."
        Else
            Return t
        End If
    End Function

End Class

End Namespace
