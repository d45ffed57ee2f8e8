Namespace Controls

    ''' <summary>
    ''' The statistics of the columns of a result (one row a column: the engine's statistics view over the query
    ''' RenreVo). Statistics is shown as it is when given; else Calcular (or the button) runs the statistics query of
    ''' RenreVo on EngineContext. SourceDataTable is the result the statistics are of, when the caller has it.
    ''' </summary>
    Public Class DataTableStatisticsControl
        Inherits DockPanel

        Private ReadOnly Grid As New DataGrid With {.IsReadOnly = True, .AutoGenerateColumns = True}
        Private ReadOnly Aviso As New TextBlock With {.Foreground = Media.Brushes.Firebrick, .TextWrapping = TextWrapping.Wrap}
        Private _Statistics As DataTable

        Public Sub New()
            Dim boton As New Button With {.Content = Literals.ShowStatistics, .Margin = New Thickness(3), .HorizontalAlignment = HorizontalAlignment.Left}
            AddHandler boton.Click, Sub() Calcular()
            DockPanel.SetDock(boton, Dock.Top)
            DockPanel.SetDock(Aviso, Dock.Top)
            Children.Add(boton)
            Children.Add(Aviso)
            Children.Add(Grid)
        End Sub

        Public Property RenreVo As String
        Public Property EngineContext As EngineContext
        Public Property SourceDataTable As DataTable

        Public Property Statistics As DataTable
            Get
                Return _Statistics
            End Get
            Set(value As DataTable)
                _Statistics = value
                Grid.ItemsSource = value?.DefaultView
            End Set
        End Property

        ''' <summary>
        ''' Runs the statistics query of RenreVo and shows its rows (or why it failed).
        ''' </summary>
        Public Sub Calcular()
            Aviso.Text = Nothing
            If String.IsNullOrWhiteSpace(RenreVo) OrElse EngineContext Is Nothing Then Return
            Dim engine = EngineContext
            Dim code = RenreVo
            Try
                Statistics = SydadexApplication.ExecuteLongFunction(Function() code.ToQueryStatement().SelectStatisticsSql().ExecuteQuery(engine))
            Catch ex As Exception
                Aviso.Text = ex.Message
            End Try
        End Sub

    End Class

End Namespace
