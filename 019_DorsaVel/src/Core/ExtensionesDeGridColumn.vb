Imports System.Runtime.CompilerServices
Imports System.Windows.Data
Imports DevExpress.Xpf.Grid

Partial Public Module ExtensionesDeGridColumn

    ''' <summary>
    ''' Formats a column of a grid that shows a DataTable after the type of its data column: whole numbers with
    ''' thousands separators, other numbers with two decimals, dates with date and time, numbers to the right.
    ''' </summary>
    <Extension>
    Public Sub DarFormato(column As GridColumn, grid As GridControl)
        Dim table = If(TryCast(grid?.ItemsSource, DataTable), TryCast(grid?.ItemsSource, DataView)?.Table)
        If table Is Nothing OrElse column?.FieldName Is Nothing OrElse Not table.Columns.Contains(column.FieldName) Then Return
        Dim t = table.Columns(column.FieldName).DataType
        Dim format As String = Nothing
        If {GetType(Byte), GetType(Short), GetType(Integer), GetType(Long)}.Contains(t) Then
            format = "N0"
        ElseIf {GetType(Decimal), GetType(Double), GetType(Single)}.Contains(t) Then
            format = "N2"
        ElseIf t Is GetType(Date) OrElse t Is GetType(DateTimeOffset) Then
            format = "g"
        End If
        If format Is Nothing Then Return
        column.Binding = New Binding("[" & column.FieldName & "]") With {.StringFormat = "{0:" & format & "}"}
        If format <> "g" Then column.HorizontalContentAlignment = HorizontalAlignment.Right
    End Sub

End Module
