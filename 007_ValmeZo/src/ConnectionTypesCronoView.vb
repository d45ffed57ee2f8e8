' Lists one row per connection type with its type discriminator, CLR type name, SQL dialect and a
' description from the connection type properties document. Table creates a throwaway instance of
' each type to read its dialect, so every listed type needs a parameterless constructor that
' InvokeConstructor can call.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<Name("crono$connection_types")>
Public Class ConnectionTypesCronoView
    Inherits DataTableCronoView
    Implements MetadataCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.connection_types"
    Public Const ConnectionTypeColumnName As String = "connection_type"
    Public Const CodeNameColumnName As String = "code_name"
    Public Const DialectColumnName As String = "dialect"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable()
            table.AddColumn(Of String)(ConnectionTypeColumnName)
            table.AddColumn(Of String)(CodeNameColumnName)
            table.AddColumn(Of String)(DialectColumnName)
            table.AddColumn(Of String)(DescriptionColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table() As DataTable
        Dim result = EmptyTable

        Dim doc = CommonResources.ConnectionTypePropertiesDocs

        For Each connectionType In ConnectionTypes()
            Dim dataSource = CType(connectionType.DerivedType.InvokeConstructor(), DataSourceBase)
            ' A generic data source gets Nothing as its dialect; every other type reports its
            ' Dialect as text.
            Dim dialectName = If(TypeOf (dataSource) Is DatasourceGeneric, Nothing, dataSource.Dialect.ToString)
            ' The discriminator string is both the first column and the key into the document; a
            ' missing section leaves the description Nothing.
            Dim connectionTypeName = connectionType.TypeDiscriminator.ToString
            result.Rows.Add(connectionTypeName, connectionType.DerivedType.Name, dialectName, doc.Section(connectionTypeName)?.Description)
        Next

        Return result
    End Function

    Public Shared Function ConnectionTypes() As IEnumerable(Of JsonDerivedTypeAttribute)
        ' This same list also feeds ConnectionTypePropertiesCronoView, so both views list the same
        ' types.
        Return TypePropertiesCronoView.DerivedTypes(GetType(DataSourceBase), GetType(DatasourceNamed))
    End Function

End Class
