' Reads a CSV file from Location, trims the whitespace in every line, parses the text into a
' DataTable and returns it unpivoted.
Imports Sydadex.Sql

''' <summary>
''' Crono$UnpivotCsv
''' </summary>
<Name("Crono$UnpivotCsv")>
Public Class UnpivotCsvCronoView
    Inherits DataTableCronoView
    Implements EtlCronoView

    Public Const ViewName = "crono.unpivotcsv"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Sub New()

    End Sub

    <Index(0)>
    Public Property Location As String

    ''' <summary>
    ''' There is no fixed schema, because the columns come from the CSV content.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        ' context is dereferenced without a null check, so Table needs a non-null context.
        Dim csvContent = Me.Location.ToFileLocation(context.EngineContext).ReadAllText().TrimAllWhitespaceInEveryLine()
        Dim result = csvContent.CsvToDataTable(True, Nothing).UnpivotTable
        Return result
    End Function

End Class
