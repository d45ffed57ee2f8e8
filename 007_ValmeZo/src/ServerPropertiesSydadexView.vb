' Returns a DataTable of SQL Server configuration values by running a query built from every
' ServerProperty enum value against the request's connection.
Imports Sydadex.Sql

''' <summary>
''' Virtual view that exposes the properties of the SQL Server configuration, using the 'SERVERPROPERTY' function.
''' </summary>
<Name("Sydadex$server_properties")>
Public Class ServerPropertiesSydadexView
    Inherits DataTableCronoView
    Implements MetadataDatabaseSydadexView

    Public Const ViewName As String = "sydadex.server_properties"
    Public Const PropertyNameColumnName As String = "property_name"
    Public Const ValueColumnName As String = "value"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result As New DataTable

            result.AddColumn(Of String)(PropertyNameColumnName)
            result.AddColumn(Of String)(ValueColumnName)

            Return result
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable

        Dim nameColumnName = "name"
        ' Each enum value becomes "<serialized value> name", and the shared nameColumnName ties
        ' these entries to the name used in the SELECT and in the SERVERPROPERTY argument.
        Dim serverPropertiesColumns = GetEnumValues(Of ServerProperty)().Select(Function(p) New With {p, .value = $"{p.ToString.SydadexSerialize} {nameColumnName}"})
        Dim columns = serverPropertiesColumns.Select(Function(a) a.value)
        Dim sql = $"SELECT {nameColumnName} {PropertyNameColumnName},SERVERPROPERTY({nameColumnName}) [{ValueColumnName}] varchar(255) FROM COLUMN ({columns.JoinComma})".NoTranslate

        ' Runs on context.Connection, falling back to the engine context's connection when that is
        ' Nothing.
        Return If(context.Connection, context?.EngineContext?.Connection).ExecuteQuery(sql)
    End Function
End Class
