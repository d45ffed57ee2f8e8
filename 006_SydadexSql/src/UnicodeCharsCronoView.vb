''' <summary>
''' Builds the unicode characters view by transpiling an embedded script and splicing an embedded
''' CSV, converted to SQL, into it.
''' </summary>
<Name("crono$unicode_chars")>
Public Class UnicodeCharsCronoView : Implements ICronoView, MiscCronoView

    ''' <summary>
    ''' No column list is kept for this view.
    ''' </summary>
    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property

    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        Dim sql = EmbeddedResources.UnicodeChars.TranspileSingle(context?.ParseOptions)
        Dim dummy As New Text.StringBuilder

        dummy.AppendLine("(")
        ' The CSV is converted with the SQL Server dialect, whatever dialect the context uses.
        dummy.AppendLine(EmbeddedResources.UnicodeCharsCSV.CsvToSql(SqlDialect.SQLServer).TabuladoTalCual)
        dummy.AppendLine(")")

        ' Every XXX placeholder gets the parenthesized CSV query, and the whole result is wrapped
        ' as SQL backtick text.
        Return String.Format("SQL`{0}`", sql.Replace("XXX", dummy.ToString))
    End Function

End Class
