' Shows a modal panel with one labelled text box per run parameter, but only when at least one
' parameter lacks a value. ShowIfNeeded builds the panel from the list and keeps each parameter's
' box in a dictionary. After the user accepts, it reads every box back into its parameter and then
' tells the dependent object.
Namespace Paneles

    ''' <summary>
    ''' Asks for the values of the parameters a run uses when any of them has no value yet; the values typed are set on the
    ''' parameters and the dependent object is told (IParameterDependent.OnParametersUpdated).
    ''' </summary>
    Public Class PanelConfigurarParametros
        Inherits PanelBase

        Private ReadOnly Boxes As New Dictionary(Of Parameter, TextBox)

        Private Sub New(parameters As IEnumerable(Of Parameter))
            MyBase.New(Literals.Parameters)
            Dim grid As New Grid With {.Margin = New Thickness(8)}
            grid.ColumnDefinitions.Add(New ColumnDefinition With {.Width = GridLength.Auto})
            grid.ColumnDefinitions.Add(New ColumnDefinition With {.MinWidth = 200})
            For Each p In parameters
                grid.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})
                Dim label As New TextBlock With {.Text = p.Key, .ToolTip = p.Description, .Margin = New Thickness(0, 2, 8, 2), .VerticalAlignment = VerticalAlignment.Center}
                Dim box As New TextBox With {.Text = If(p.Value?.Value Is Nothing, String.Empty, p.Value.Value.ToString), .Margin = New Thickness(0, 2, 0, 2)}
                Grid.SetRow(label, grid.RowDefinitions.Count - 1)
                Grid.SetRow(box, grid.RowDefinitions.Count - 1)
                Grid.SetColumn(box, 1)
                grid.Children.Add(label)
                grid.Children.Add(box)
                ' The dictionary is keyed by parameter, so a parameter listed twice gets two rows
                ' but keeps only its last box.
                Boxes(p) = box
            Next
            Items.Add(grid)
            IsHeightSizable = False
        End Sub

        Private Shared Function NeedsValue(p As Parameter) As Boolean
            Return p.Value Is Nothing OrElse p.Value.Value Is Nothing
        End Function

        ''' <summary>True when nothing had to be asked or the user accepted.</summary>
        Public Shared Function ShowIfNeeded(pd As IParameterDependent, parameters As IEnumerable(Of Parameter), cat As ICommonCatalog) As Boolean
            Dim list = If(parameters, Enumerable.Empty(Of Parameter)).ToList
            ' When the list is empty or Nothing, or every parameter already has a value, no window
            ' opens and True is returned. Cancelling the window returns False and leaves the
            ' values unchanged.
            If Not list.Any(AddressOf NeedsValue) Then Return True
            For Each p In list
                p.UpdateCatalog(cat)
            Next
            Dim panel As New PanelConfigurarParametros(list)
            If Not VentanaBase.MostrarVentana(panel) Then Return False
            For Each entry In panel.Boxes
                Dim text = entry.Value.Text
                ' An empty box clears the parameter's value. Any other text, including an old
                ' value left as shown, becomes a new expression bound to the catalog.
                If String.IsNullOrEmpty(text) Then
                    entry.Key.Value = Nothing
                Else
                    entry.Key.Value = New SydadexExpression(text) With {.Catalog = cat}
                End If
            Next
            ' The dependent object is told even when no text changed; a Nothing pd is skipped.
            pd?.OnParametersUpdated(list)
            Return True
        End Function

    End Class

End Namespace
