Imports DevExpress.Xpf.Charts
Imports ValmeZo

Namespace DorsaVel.Etl
''' <summary>
''' The chart of a process's last loads (the loads history panel binds DataSource to them): for each load, by its start
''' (the table's first date column), the rows it moved (its numeric columns whose name holds "rows"), a bar series each.
''' </summary>
Public Class ChartControlEtl
    Inherits ChartControl

    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)
        If e.Property Is DataSourceProperty Then BuildSeries(TryCast(e.NewValue, DataTable))
    End Sub

    Private Sub BuildSeries(loads As DataTable)
        Dim chartDiagram As New XYDiagram2D
        If loads IsNot Nothing Then
            Dim columns = loads.Columns.Cast(Of DataColumn).ToList
            Dim start = columns.FirstOrDefault(Function(c) c.DataType Is GetType(Date) OrElse c.DataType Is GetType(DateTimeOffset))
            For Each rows In columns.Where(Function(c) c.ColumnName.IndexOf("rows", StringComparison.OrdinalIgnoreCase) >= 0 AndAlso c.DataType.IsNumericType)
                chartDiagram.Series.Add(New BarSideBySideSeries2D With {.DisplayName = rows.ColumnName, .ArgumentDataMember = start?.ColumnName, .ValueDataMember = rows.ColumnName})
            Next
        End If
        Diagram = chartDiagram
    End Sub

End Class
End Namespace
