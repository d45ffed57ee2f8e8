''' <summary>
''' Produces the emoji view's query text by taking a transpiled template and replacing its XXX
''' marker with a parenthesised block of SQL values. That block is generated from an embedded CSV
''' for the SQL Server dialect, and the result is wrapped as SQL`...`. No column list is kept.
''' </summary>
<Name(CronoViewName.Emojis)>
Public Class EmojisCronoView
    : Implements ICronoView, MiscCronoView

    ''' <summary>
    ''' No column list is kept for this view.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property
    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        ' A Nothing context passes Nothing as the parse options instead of failing.
        Dim strbField = EmbeddedResources.Emojis.TranspileSingle(context?.ParseOptions)

        Dim sqlValues As New System.Text.StringBuilder()
        sqlValues.AppendLine("(")
        sqlValues.AppendLine(EmbeddedResources.EmojisCSV.CsvToSql(SqlDialect.SQLServer).TabuladoTalCual())
        sqlValues.AppendLine(")")
        ' String.Replace substitutes every XXX in the template, not just the first.
        Dim res = $"SQL`{strbField.Replace("XXX", sqlValues.ToString())}`"
        Return res
    End Function
End Class 'EmojisCronoView
