Namespace Paneles

    ''' <summary>
    ''' The statistics of the columns of a table or query (the engine's statistics view over it), in a window.
    ''' </summary>
    Public Class PanelDataTableStatistics
        Inherits PanelBase

        Private Sub New(options As PanelDataTableStatisticsOptions)
            MyBase.New(Literals.ShowStatistics & " " & If(options.TableName, String.Empty))
            Dim renreVo = If(options.RenreVo, options.TableName?.ToIdentifier.SelectAllSql)
            Dim control As New Controls.DataTableStatisticsControl With {.RenreVo = renreVo, .EngineContext = options.EngineContext}
            Items.Add(control)
            StartSize = New Size(900, 600)
            MostrarBtnCancelar = False
            AcceptIconVisible = False
            BtnAceptarSoloCierra = True
            AddHandler Loaded, Sub() control.Calcular()
        End Sub

        Public Shared Shadows Sub ShowDialog(options As PanelDataTableStatisticsOptions)
            VentanaBase.MostrarVentana(New PanelDataTableStatistics(options))
        End Sub

        ''' <summary>
        ''' The statistics of the rows a statement reads (SELECT * before its text, as its value commands read them).
        ''' </summary>
        Public Shared Shadows Sub ShowDialog(statement As IStatement, engine As EngineContext)
            ShowDialog(New PanelDataTableStatisticsOptions With {.RenreVo = $"SELECT * {statement.RenreVo}", .EngineContext = engine})
        End Sub

    End Class

End Namespace
