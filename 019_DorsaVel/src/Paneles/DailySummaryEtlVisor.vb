Imports System.Windows.Data

Namespace Paneles

    ''' <summary>
    ''' The loads of a process summed by day: for each day (of the first date column of Loads), how many loads there
    ''' were, the rows they moved (the sum of the columns whose name holds "rows") and how many ended with an error (a
    ''' column whose name holds "error" with text). Loads is bound by default to SummaryViewModel.DataTable of the
    ''' DataContext (the loads history panel).
    ''' </summary>
    Public Class DailySummaryEtlVisor
        Inherits DataGrid

        Public Shared ReadOnly LoadsProperty As DependencyProperty = DependencyProperty.Register(NameOf(Loads), GetType(DataTable), GetType(DailySummaryEtlVisor),
            New FrameworkPropertyMetadata(Nothing, Sub(d, e) DirectCast(d, DailySummaryEtlVisor).Resumir()))

        Public Sub New()
            IsReadOnly = True
            AutoGenerateColumns = True
            SetBinding(LoadsProperty, New Binding("SummaryViewModel.DataTable"))
        End Sub

        Public Property Loads As DataTable
            Get
                Return GetValue(LoadsProperty)
            End Get
            Set(value As DataTable)
                SetValue(LoadsProperty, value)
            End Set
        End Property

        Private Sub Resumir()
            ItemsSource = Summary(Loads)?.DefaultView
        End Sub

        ''' <summary>
        ''' The table of the summary by day, newest first (Nothing when loads has no date column).
        ''' </summary>
        Public Shared Function Summary(loads As DataTable) As DataTable
            If loads Is Nothing Then Return Nothing
            Dim cols = loads.Columns.Cast(Of DataColumn)
            Dim fecha = cols.FirstOrDefault(Function(c) c.DataType Is GetType(Date) OrElse c.DataType Is GetType(DateTimeOffset))
            If fecha Is Nothing Then Return Nothing
            Dim filas = cols.Where(Function(c) c.ColumnName.IndexOf("rows", StringComparison.OrdinalIgnoreCase) >= 0 AndAlso IsNumericType(c.DataType)).ToList
            Dim errores = cols.FirstOrDefault(Function(c) c.ColumnName.IndexOf("error", StringComparison.OrdinalIgnoreCase) >= 0)
            Dim res As New DataTable("DailySummary")
            res.Columns.Add("Day", GetType(Date))
            res.Columns.Add("Loads", GetType(Integer))
            res.Columns.Add("Rows", GetType(Long))
            res.Columns.Add("Errors", GetType(Integer))
            Dim dias = loads.Rows.Cast(Of DataRow).Where(Function(r) Not r.IsNull(fecha)).
                GroupBy(Function(r) If(TypeOf r(fecha) Is DateTimeOffset, DirectCast(r(fecha), DateTimeOffset).Date, CDate(r(fecha)).Date)).
                OrderByDescending(Function(g) g.Key)
            For Each dia In dias
                res.Rows.Add(dia.Key,
                             dia.Count,
                             dia.Sum(Function(r) filas.Sum(Function(c) If(r.IsNull(c), 0L, System.Convert.ToInt64(r(c))))),
                             If(errores Is Nothing, 0, dia.Count(Function(r) Not r.IsNull(errores) AndAlso r(errores).ToString.Trim <> String.Empty)))
            Next
            Return res
        End Function

        Private Shared Function IsNumericType(t As Type) As Boolean
            Return {GetType(Byte), GetType(Short), GetType(Integer), GetType(Long), GetType(Decimal), GetType(Double), GetType(Single)}.Contains(t)
        End Function

    End Class

End Namespace
