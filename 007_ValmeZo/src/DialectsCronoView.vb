' Lists each dialect in Dialect.SupportedDialects with its name and its description attribute
' text, one row per dialect, in the order that sequence yields them.
Imports Sydadex.Sql

<Name("crono$dialects")>
Public Class DialectsCronoView
    Inherits DataTableCronoView
    Implements StableCronoView
    Implements MetadataCronoView

    Public Const ViewName As String = "crono.dialects"
    Public Const NameColumnName As String = "name"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable
            table.AddColumn(Of String)(NameColumnName)
            table.AddColumn(Of String)(DescriptionColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim result = EmptyTable

        For Each d In Dialect.SupportedDialects
            ' The name column is the dialect's ToString text, and the description comes from
            ' DescriptionAttribute rather than a document lookup.
            result.Rows.Add(d.ToString, d.DescriptionAttribute)
        Next

        Return result
    End Function

End Class
