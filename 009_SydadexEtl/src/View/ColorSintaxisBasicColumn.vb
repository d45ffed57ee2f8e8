' Fills a TextBlock's inlines from the column set on its attached Columna property, and rebuilds
' them on every change. The type shown is FullSqlType for a ColumnInfo and DataType for any other
' column. It is followed by NOT NULL when the column isn't nullable.
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports ValmeZo

Namespace Sydadex.Etl.View
''' <summary>
''' The attached Columna of a TextBlock: the column's definition in it, its name in bold and its type in blue.
''' </summary>
Public Class ColorSintaxisBasicColumn

    Public Shared ReadOnly ColumnaProperty As DependencyProperty = DependencyProperty.RegisterAttached("Columna", GetType(Object), GetType(ColorSintaxisBasicColumn),
        New FrameworkPropertyMetadata(Nothing, AddressOf OnColumnaChanged))

    Public Shared Function GetColumna(d As DependencyObject) As Object
        Return d.GetValue(ColumnaProperty)
    End Function

    Public Shared Sub SetColumna(d As DependencyObject, value As Object)
        d.SetValue(ColumnaProperty, value)
    End Sub

    Private Shared Sub OnColumnaChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim text = TryCast(d, TextBlock)
        ' Set on anything other than a TextBlock, the value is stored but nothing is drawn.
        If text Is Nothing Then Return
        ' Clearing first means a null or non-column value leaves the TextBlock empty instead of
        ' showing the previous column.
        text.Inlines.Clear()
        Dim column = TryCast(e.NewValue, ICommonTableColumn)
        If column Is Nothing Then Return
        text.Inlines.Add(New Run(column.Name) With {.FontWeight = FontWeights.Bold})
        Dim type = If(TypeOf column Is ColumnInfo, CType(column, ColumnInfo).FullSqlType, column.DataType)
        text.Inlines.Add(New Run($" {type}{If(column.IsNullable, "", " NOT NULL")}") With {.Foreground = Brushes.Blue})
    End Sub

End Class
End Namespace
