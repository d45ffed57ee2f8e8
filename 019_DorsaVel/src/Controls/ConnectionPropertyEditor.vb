' Edits an IDataSource property by opening the data-source selection panel with the current value
' preselected. Double-click goes through the inherited EditValue, and the commands offered are
' Edit and Clear. The text shown reports only whether a source is set.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql
Imports DorsaVel.Paneles

Namespace Controls

    Public Class ConnectionPropertyEditor
        Inherits PropertyEditor(Of IDataSource)

        Public Sub New(obj As Object)
            MyBase.New(obj)
        End Sub

        Public Sub New(obj As Object, node As InstanceNode)
            MyBase.New(obj, node)
        End Sub

        Public Sub New(prop As Reflection.PropertyInfo, obj As Object, node As InstanceNode)
            MyBase.New(prop, obj, node)
        End Sub

        ''' <summary>
        ''' The panel receives Value as its default, and whatever PanelDataSource.Select returns
        ''' becomes this editor's result.
        ''' </summary>
        Public Overrides Function ShowEditor(t As Type) As Object
            Return PanelDataSource.Select(New PanelDataSourceOptions With {
                                              .DefaultValue = Value
                                              })
        End Function

        Public Overrides Function Commands() As IEnumerable(Of Comando)
            Return {EditCommand, ClearCommand}
        End Function

        Public Overrides Sub OnDoubleClick()
            EditValue()
        End Sub

        ''' <summary>
        ''' Shows a fixed label whenever a source is set and Nothing when it is not, without
        ''' describing the source itself.
        ''' </summary>
        Public Overrides Function DisplayText() As String
            Return If(Value IsNot Nothing, "DATA SOURCE", Nothing)
        End Function

    End Class

End Namespace
