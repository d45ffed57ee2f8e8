Imports System.Windows.Media

Namespace Reports

    ''' <summary>
    ''' Edits a query of a catalog: its name and its RenreVo code. On accept the code is read again against the catalog
    ''' (Query is the new query; a code that doesn't read keeps the panel open and says why).
    ''' </summary>
    Public Class PanelQueryProperties
        Inherits PanelBase

        Private ReadOnly Options As PanelQueryPropertiesOptions
        Private ReadOnly Nombre As New TextBox With {.Margin = New Thickness(0, 2, 0, 6)}
        Private ReadOnly Codigo As New TextBox With {.AcceptsReturn = True, .AcceptsTab = True, .FontFamily = New FontFamily("Consolas"),
                                                    .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}

        Public Sub New(options As PanelQueryPropertiesOptions)
            MyBase.New(Literals.Query)
            Me.Options = options
            Query = options.Query
            Nombre.Text = Query?.Name
            Codigo.Text = Query?.RenreVo
            Dim panel As New DockPanel With {.Margin = New Thickness(8)}
            Dim cabecera As New StackPanel
            cabecera.Children.Add(New TextBlock With {.Text = Literals.Name})
            cabecera.Children.Add(Nombre)
            If options.Catalog IsNot Nothing Then cabecera.Children.Add(New TextBlock With {.Text = options.Catalog.Name, .Foreground = Brushes.DimGray, .Margin = New Thickness(0, 0, 0, 4)})
            DockPanel.SetDock(cabecera, Dock.Top)
            panel.Children.Add(cabecera)
            panel.Children.Add(Codigo)
            Items.Add(panel)
            StartSize = New Size(800, 600)
        End Sub

        ''' <summary>
        ''' The edited query (the one given until the panel is accepted).
        ''' </summary>
        Public ReadOnly Property Query As Query

        Public Overrides Function GuardarCambios() As Boolean
            Try
                Dim q As New Query(Options.Catalog, Codigo.Text)
                q.Name = Nombre.Text
                _Query = q
                Return True
            Catch ex As Exception
                UserInteraction.Box(ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
