' Holds how a panel is shown: its panel type, display columns, and table and chart options. It can
' be built empty, from a panel type and chart title, or from a data panel whose query columns
' become display columns. MergeColumns reconciles the column list with a new set by FieldName.
Imports Sydadex.Sql

<SDL("DISPLAY APPEARANCE")>
Public Class DisplayAppearance
    Public Property PanelType As PanelType = PanelType.Table
    <DontSerializeEmpty> Public Property Columns As New List(Of DisplayColumn)
    Public Property TableOptions As New TableOptions
    Public Property ChartOptions As New ChartOptions

    Public Sub New()
    End Sub

    Public Sub New(type As PanelType, title As String)
        Me.PanelType = type
        Me.ChartOptions = New ChartOptions With {.Header = New ChartHeader With {.Title = title}}
    End Sub

    Public Sub New(dataPanel As DataPanel)
        Me.PanelType = dataPanel.Type
        Me.Columns = dataPanel.Consulta.Columns.Select(Function(col) New DisplayColumn(col)).ToList
        Me.TableOptions = dataPanel.TableOptions
        Me.ChartOptions = dataPanel.ChartOptions
    End Sub

    ''' <summary>
    ''' Drops columns whose FieldName is absent from the new set, then inserts missing ones at their
    ''' incoming index, and surviving columns keep their settings. Example: [A,B,C] merged with
    ''' [B,D] gives [B], then [B,D].
    ''' </summary>
    Public Sub MergeColumns(columns As IEnumerable(Of DisplayColumn))
        For Each col In Me.Columns.ToList
            If columns.FirstOrDefault(Function(newCol As DisplayColumn) newCol.FieldName = col.FieldName) Is Nothing Then Me.Columns.Remove(col)
        Next
        For index = 0 To CInt(columns.Count) - 1
            Dim col = columns.ElementAt(index)
            If Me.Columns.FirstOrDefault(Function(column As DisplayColumn) column.FieldName = col.FieldName) Is Nothing Then Me.Columns.Insert(index, col)
        Next
    End Sub

End Class
