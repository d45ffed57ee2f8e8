<Name("crono$unicode_chars")>
Public Class UnicodeCharsCronoView : Implements ICronoView, MiscCronoView

    Public Function RenreVo(context As ISharedContext) As String Implements ICronoView.RenreVo
        ' The script is transpiled for the context's dialect, while the CSV rows below are always
        ' rendered as SQL Server SQL.
        Dim sql = EmbeddedResources.UnicodeChars.TranspileSingle(context?.ParseOptions)
        Dim dummy As New Text.StringBuilder

        dummy.AppendLine("(")
        dummy.AppendLine(EmbeddedResources.UnicodeCharsCSV.CsvToSql(SqlDialect.SQLServer).TabuladoTalCual)
        dummy.AppendLine(")")

        ' Every "XXX" in the transpiled script is replaced by the parenthesised CSV rows, so that
        ' marker must not appear in the script for any other purpose.
        Return String.Format("SQL`{0}`", sql.Replace("XXX", dummy.ToString))
    End Function

End Class
