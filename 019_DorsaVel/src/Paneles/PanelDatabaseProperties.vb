' Fetches the current database's information once, before the window is built, then lays it out as
' a read-only form of label and value rows in a two-column grid. The panel never queries the data
' source itself, and its accept button only closes the window.
Namespace Paneles

    ''' <summary>
    ''' The properties of the database a data source connects to, as the engine's databases view gives them (name,
    ''' collation, state, user access, system database) and how many tables it has.
    ''' </summary>
    Public Class PanelDatabaseProperties
        Inherits PanelBase

        Private Sub New(ds As IDataSource, info As DbInfo)
            ' With no information, the title falls back to the data source's own text.
            MyBase.New(If(info?.Name, ds?.ToString))
            Dim tabla As New Grid With {.Margin = New Thickness(8)}
            tabla.ColumnDefinitions.Add(New ColumnDefinition With {.Width = GridLength.Auto})
            tabla.ColumnDefinitions.Add(New ColumnDefinition)
            ' Each tuple becomes one row. When info is Nothing, every ?. chain stops there and
            ' gives Nothing, so the rows show empty boxes instead of failing.
            Dim filas = {(Literals.Name, info?.Name), ("Collation", info?.CollationName), ("State", info?.State), ("User access", info?.UserAccess),
                         ("System database", info?.IsSystemDatabase.ToString), (Literals.Tables, info?.Tables?.Count.ToString)}
            For Each f In filas
                tabla.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})
                Dim etiqueta As New TextBlock With {.Text = f.Item1, .FontWeight = FontWeights.DemiBold, .Margin = New Thickness(0, 2, 10, 2)}
                Dim valor As New TextBox With {.Text = f.Item2, .IsReadOnly = True, .Margin = New Thickness(0, 2, 0, 2)}
                ' The row index is Count - 1 because the row for this pair was added just above.
                Grid.SetRow(etiqueta, tabla.RowDefinitions.Count - 1)
                Grid.SetRow(valor, tabla.RowDefinitions.Count - 1)
                Grid.SetColumn(valor, 1)
                tabla.Children.Add(etiqueta)
                tabla.Children.Add(valor)
            Next
            Items.Add(tabla)
            ' The height stays fixed while the width can change, so the rows keep their natural
            ' height.
            IsHeightSizable = False
            MostrarBtnCancelar = False
            AcceptIconVisible = False
            BtnAceptarSoloCierra = True
        End Sub

        Public Shared Shadows Sub ShowDialog(ds As IDataSource)
            ' The lookup runs through ExecuteLongFunction, and its result, or Nothing, is handed
            ' to the constructor.
            Dim info = SydadexApplication.ExecuteLongFunction(Function() ds.GetCurrentDbInfo())
            VentanaBase.MostrarVentana(New PanelDatabaseProperties(ds, info))
        End Sub

    End Class

End Namespace
