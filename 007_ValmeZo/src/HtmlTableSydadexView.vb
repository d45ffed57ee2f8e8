' Turns one table of an HTML file into a DataTable. Table reads the file at Location, parses it as
' an XML document and passes it with Index to the first GetDataTable, which picks the table
' element and hands it to the second overload that builds columns and rows.
Imports Sydadex.Sql

<Name("Sydadex$html_table")>
Public Class HtmlTableSydadexView
    Inherits DataTableCronoView
    Implements EtlSydadexView

    Public Const ViewName = "sydadex.html_table"

    Public Shared ReadOnly Identifier As Sql.IIdentifier = "sydadex.html_table".ToIdentifier

    Sub New()
        Me.Index = 0
    End Sub

    <Index(0)>
    Public Property Location As String

    <Index(1)>
    Public Property Index As Integer

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim xdoc = Me.Location.ToFileLocation(context.EngineContext).ReadAllText.ToXDocument

        Return GetDataTable(xdoc, Me.Index)

    End Function

    Public Shared Function GetDataTable(doc As Xml.Linq.XDocument, tableIndex As Integer) As DataTable
        ' Index is zero-based over every table element in document order; an index past the last
        ' one throws TableNotFound.
        Dim tableElement = doc.GetDescendants("table").Skip(tableIndex).FirstOrDefault

        If tableElement Is Nothing Then
            Throw New SydadexException(Language.Literals.TableNotFound)
        End If

        Return HtmlTableSydadexView.GetDataTable(tableElement)

    End Function

    Public Shared Function GetDataTable(tableElement As Xml.Linq.XElement) As DataTable

        Dim ths = tableElement.GetDescendants("th").ToList

        Dim result As New DataTable
        Dim hasHeader As Boolean = False

        ' With any th cells, their text names the columns and the first tr is taken to be the
        ' header row and skipped; otherwise columns are named "Column 1", "Column 2" and so on
        ' after the td count of the first tr.
        If ths.IsNotNullOrEmpty Then
            hasHeader = True
            For Each th In ths
                result.Columns.Add(th.Value)
            Next
        Else
            Dim td = tableElement.GetDescendant("tr")

            If td IsNot Nothing Then
                For rowIndex = 1 To td.GetDescendants("td").Count
                    result.Columns.Add($"Column {rowIndex}".NoTranslate)
                Next
            End If
        End If

        Dim rowsCount = 0

        For Each tr In tableElement.GetDescendants("tr")
            If Not (rowsCount = 0 AndAlso hasHeader) Then
                Dim values = tr.GetDescendants("td").Select(Function(td) CObj(td.Value)).ToArray
                result.Rows.Add(values)
            End If

            rowsCount += 1
        Next
        Return result

    End Function

End Class
