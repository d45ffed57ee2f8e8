' Reads CSV text through CsvSydadexViewBase, trims every line, and hands it with this view's
' separator, header flag and index column names to CsvToTableBuilder, whose table becomes the
' view's result.
Imports Sydadex.Sql

<Name("Sydadex$Csv")>
Friend Class CsvSydadexView
    Inherits CsvSydadexViewBase
    Implements EtlSydadexView

    Public Const ViewName = "sydadex.csv"

    Public Shared ReadOnly Identifier As Sql.IIdentifier = "sydadex.csv".ToIdentifier
    ''' <summary>
    ''' Column names are expected in the first line unless a caller turns this off.
    ''' </summary>
    Sub New()
        WithColumnNames = True

    End Sub

    Public Property Separator As String
    Public Property WithColumnNames As Boolean
    Public Property IndexColumnName As String
    Public Property ParentIndexColumnName As String

    Public Overrides Function Table(context As Sql.TranspileContext) As DataTable
        Dim csvText = CSV(context.EngineContext)

        csvText = csvText.TrimAllWhitespaceInEveryLine

        Return New CsvToTableBuilder(csvText) With {
            .WithColumnNames = WithColumnNames,
            .Separator = Separator,
            .IndexColumnName = IndexColumnName,
            .ParentIndexColumnName = ParentIndexColumnName}.Table

    End Function

End Class
