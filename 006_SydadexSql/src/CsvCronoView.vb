''' <summary>
''' Base class for views whose rows come from CSV text; subclasses supply only that text.
''' </summary>
Public MustInherit Class CsvCronoView : Implements ICronoView, IWithSourceLocation

    Public MustOverride ReadOnly Property CSV As String

    ''' <summary>
    ''' No column list is kept: the columns are the CSV's header, which some views (directory) only
    ''' have once they are read.
    ''' </summary>
    Public Overridable ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
        Get
            Return Nothing
        End Get
    End Property

    Public Function RenreVo(context As TranspileContext) As String Implements ICronoView.RenreVo
        ' CSV is read again on every call, so derived views that compute it repeat their lookup
        ' each time.
        Return String.Format("sql`{0}`", CSV.CsvToSql(context.GetSqlDialect))
    End Function

    Public Property SourceLocation As ISharedLocation Implements IWithSourceLocation.SourceFileLocation
End Class
