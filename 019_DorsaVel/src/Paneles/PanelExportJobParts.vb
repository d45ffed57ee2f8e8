Imports System.Windows.Data
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Ribbon

''' Parts of PanelExportJob's XAML (DataContext: the panel's Clon, or the selected query node for the query editor).
Namespace Paneles

    ''' <summary>The ribbon group of the export job panel: new query.</summary>
    Public Class ExportJobRibbonTopGroup
        Inherits RibbonPageGroup

        Public Sub New()
            Caption = Literals.Queries
            Dim newQuery As New BarButtonItem With {.Content = Literals.NewQuery}
            newQuery.SetBinding(BarItem.CommandProperty, New Binding("NewQueryCommand"))
            Items.Add(newQuery)
        End Sub
    End Class

    ''' <summary>The job's name and description.</summary>
    Public Class TabItemExportJobGeneral
        Inherits ContentControl

        Public Sub New()
            Dim panel As New StackPanel With {.Margin = New Thickness(4)}
            For Each entry In {(Literals.Name, "Name"), (Literals.Description, "Description")}
                panel.Children.Add(New TextBlock With {.Text = entry.Item1})
                Dim box As New TextBox
                box.SetBinding(TextBox.TextProperty, New Binding(entry.Item2) With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
                panel.Children.Add(box)
            Next
            Content = panel
        End Sub
    End Class

    ''' <summary>The selected export query (a NodeExportQuery): its name and additional filter.</summary>
    Public Class ExportJobQueryEditor
        Inherits ContentControl

        Public Sub New()
            Dim panel As New StackPanel With {.Margin = New Thickness(4)}
            For Each entry In {(Literals.Name, "ExportQuery.Name"), (Literals.Filter, "ExportQuery.AdditionalFilter")}
                panel.Children.Add(New TextBlock With {.Text = entry.Item1})
                Dim box As New TextBox
                box.SetBinding(TextBox.TextProperty, New Binding(entry.Item2) With {.Mode = BindingMode.TwoWay})
                panel.Children.Add(box)
            Next
            Content = panel
        End Sub
    End Class

End Namespace
