Imports System.Windows
Imports System.Windows.Controls
Imports ValmeZo
Imports DorsaVel
Imports DorsaVel.Paneles

Namespace BellaLin.View

    ''' <summary>
    ''' The data input page of the column properties (registered for columns of a query): how the user
    ''' writes values of the column back (none, free text, a list...).
    ''' </summary>
    Public Class PanelColumnDataInputModule
        Inherits PanelColumnPropertiesModuleBase

        Private ReadOnly TypeSelector As New ComboBox With {.DisplayMemberPath = NameOf(EnumItem(Of ColumnDataInputType).Text),
                                                             .SelectedValuePath = NameOf(EnumItem(Of ColumnDataInputType).Value),
                                                             .Margin = New Thickness(8)}

        Public Sub New(column As QueryColumn)
            MyBase.New(column)
            TypeSelector.ItemsSource = EnumItem(Of ColumnDataInputType).GetValues()
            TypeSelector.SelectedValue = column.DataInputType
            Content = TypeSelector
        End Sub

        Public Overrides Sub SaveChanges()
            MyBase.SaveChanges()
            If TypeSelector.SelectedValue IsNot Nothing Then Column.DataInputType = CType(TypeSelector.SelectedValue, ColumnDataInputType)
        End Sub

    End Class

End Namespace
