' Reads the whole file, picks the delimiter from its header line, and binds the resulting
' DataTable to an editable grid. On accept, GuardarCambios serialises the table with ToCsv and
' overwrites the file. It always returns True, so a write error surfaces as an exception.
Namespace Paneles

    ''' <summary>
    ''' Edits a CSV file in a grid (its header gives the columns); on accept the rows are written back to the file with
    ''' the delimiter its header uses, quoting the values that hold it, a quote or a line break.
    ''' </summary>
    Public Class PanelEditCsv
        Inherits PanelBase

        Private ReadOnly File As FileInfo
        Private ReadOnly Table As DataTable
        Private ReadOnly Delimiter As String

        Private Sub New(file As FileInfo)
            MyBase.New(file.Name)
            Me.File = file
            Dim text = IO.File.ReadAllText(file.FullName)
            ' The header is the text before the first LF. A CR left over from CRLF does not affect
            ' the delimiter count.
            Dim header = text.Split({vbLf}, 2, StringSplitOptions.None)(0)
            ' Semicolon wins only when it appears strictly more often. For example, "a;b;c,d" has
            ' 2 against 1 and gives ";". A tie, including no delimiter at all, gives ",".
            Delimiter = If(header.Count(Function(c) c = ";"c) > header.Count(Function(c) c = ","c), ";", ",")
            Table = text.CsvToDataTable(True, Delimiter)
            Items.Add(New DataGrid With {.ItemsSource = Table.DefaultView, .AutoGenerateColumns = True, .CanUserAddRows = True, .CanUserDeleteRows = True})
            StartSize = New Size(900, 600)
        End Sub

        Public Overrides Function GuardarCambios() As Boolean
            IO.File.WriteAllText(File.FullName, ToCsv(Table, Delimiter))
            Return True
        End Function

        Friend Shared Function ToCsv(table As DataTable, delimiter As String) As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(String.Join(delimiter, table.Columns.Cast(Of DataColumn).Select(Function(c) Quote(c.ColumnName, delimiter))))
            ' Rows deleted in the grid are skipped, because reading ItemArray on a deleted row
            ' throws.
            For Each r In table.Rows.Cast(Of DataRow).Where(Function(x) x.RowState <> DataRowState.Deleted)
                ' DBNull becomes an empty field. The invariant culture writes 1.5 as "1.5", never
                ' "1,5", which could clash with a comma delimiter.
                sb.AppendLine(String.Join(delimiter, r.ItemArray.Select(Function(v) Quote(If(v Is DBNull.Value, String.Empty, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)), delimiter))))
            Next
            Return sb.ToString
        End Function

        Private Shared Function Quote(value As String, delimiter As String) As String
            ' Column names and values are quoted the same way. For example, a value with a double
            ' quote before and after hi becomes the same text wrapped in double quotes, with each
            ' inner double quote doubled.
            If value.Contains(delimiter) OrElse value.Contains("""") OrElse value.Contains(vbLf) OrElse value.Contains(vbCr) Then Return """" & value.Replace("""", """""") & """"
            Return value
        End Function

        Public Shared Function Show(file As FileInfo) As Boolean
            Return VentanaBase.MostrarVentana(New PanelEditCsv(file))
        End Function

    End Class

End Namespace
