' Edits an ICronoConsulta query property in the query editor panel, using the editor's
' EngineContext. A second command shows the query's values over the node's engine connection; it
' is enabled only while a query is set, and its state is refreshed on each value change. The
' display text is the SQL on one line, shortened when long.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace Controls

    Public Class ICronoConsultaPropertyEditor
        Inherits PropertyEditor(Of ICronoConsulta)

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
            Return PanelEditorRenreVo.EditQuery(Value, EngineContext)
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ShowValuesCommand, ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            EditValue()
        End Sub

        ''' <summary>
        ''' The CanExecute check matches the Value?. inside the action, so the values panel is
        ''' reachable only when a query is set.
        ''' </summary>
        Private ShowValuesCommand As New Comando(Literals.ShowValues, Sub() PanelValores.Mostrar(Node.EngineContext.Connection, Value?.RenreVo()), Function() Value IsNot Nothing)

        Protected Overrides Sub RaiseValueChanged()
            MyBase.RaiseValueChanged()
            ' Refreshing here keeps Show values enabled or disabled in step with setting or
            ' clearing the query.
            ShowValuesCommand.RaiseCanExecuteChanged()
        End Sub

        Public Overrides Function DisplayText() As String
            Dim texto = Value?.SQL.EnUnaLinea
            ' Example: a 61-character line exceeds 60, so its first 50 characters are trimmed and
            ' "..." is appended; a 60-character line is returned whole. When texto is Nothing, the
            ' comparison yields Nothing, If treats it as false, and Nothing is returned.
            If texto?.Length > 60 Then
                Return texto.Left(50).Trim + "..."
            End If
            Return texto
        End Function

    End Class

End Namespace
