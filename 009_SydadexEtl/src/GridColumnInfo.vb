' Describes one grid column: caption, bound field, display format, template and user layout (sort,
' width, visibility). Its Id is the field name, which the column collections use to merge saved
' layout into default columns.
Imports System.Windows
Imports DevExpress.Data

Namespace Sydadex.Etl
Public Class GridColumnInfo
    Implements IGridColumnInfo

    Public Property Id As String Implements IGridColumnInfo.Id
    Public Property Name As String
    Public Property Field As String
    Public Property DisplayFormat As String
    Public Property CellTemplate As DataTemplate
    Public Property SortOrder As ColumnSortOrder = ColumnSortOrder.None Implements IGridColumnInfo.SortOrder
    ''' <summary>
    ''' -1 together with ColumnSortOrder.None means unsorted; a NaN width means no fixed width is
    ''' set.
    ''' </summary>
    Public Property SortIndex As Integer = -1 Implements IGridColumnInfo.SortIndex
    Public Property Width As Double = Double.NaN Implements IGridColumnInfo.Width
    Public Property Visible As Boolean = True Implements IGridColumnInfo.Visible

    Public Sub New()
    End Sub

    Public Sub New(name As String, field As String)
        Me.Name = name
        Me.Field = field
        ' Id is the bound field, so saved layout matches a default column through its field name.
        Me.Id = field
    End Sub

    Public Sub CopyValuesFrom(column As GridColumnInfo)
        ' Only layout values are copied. Caption, field, format and template stay as the default
        ' column set them.
        SortIndex = column.SortIndex
        SortOrder = column.SortOrder
        Width = column.Width
        Visible = column.Visible
    End Sub

End Class
End Namespace
