' Lists the settable properties of every named DataTableCronoView type, one row per property with
' the view's schema, view name, full name, property name and readable type name. Views are ordered
' by name. They are split at $ and passed through CronoViewColumnsCronoView.ToSecureLower, so
' full_name values line up with those in that view.
Imports System.Linq
Imports System.Reflection
Imports Sydadex.Sql

<Name("Crono$crono_view_properties")>
Friend Class CronoViewPropertiesCronoView
    Inherits DataTableCronoView
    Implements MetadataCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.crono_view_properties"
    Public Const SchemaNameColumnName As String = "schema_name"
    Public Const ViewNameColumnName As String = "view_name"
    Public Const FullNameColumnName As String = "full_name"
    Public Const PropertyNameColumnName As String = "property_name"
    Public Const PropertyTypeColumnName As String = "property_type"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable
            table.AddColumn(Of String)(SchemaNameColumnName)
            table.AddColumn(Of String)(ViewNameColumnName)
            table.AddColumn(Of String)(FullNameColumnName)
            table.AddColumn(Of String)(PropertyNameColumnName)
            table.AddColumn(Of String)(PropertyTypeColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable

        Dim viewProperties = EmptyTable

        For Each viewType In DataTableCronoViewTypes()

            Dim name = viewType.GetName
            Dim schemaName = name.Split("$").First.ToLower
            ' Reusing the shared ToSecureLower keeps view_name identical to the value the columns
            ' view produces for the same type.
            Dim viewName = CronoViewColumnsCronoView.ToSecureLower(name.Split("$").Last)
            Dim fullName = $"{schemaName}.{viewName}"

            ' Properties without a setter are skipped, so a view with no settable serializable
            ' properties adds no rows.
            For Each p As PropertyInfo In viewType.GetSerializableProperties.Where(Function(prop) prop.CanWrite)
                ' HumanName gives a readable type name for property_type instead of the raw CLR
                ' name.
                viewProperties.Rows.Add(schemaName, viewName, fullName, p.Name, p.PropertyType.HumanName)
            Next
        Next

        Return viewProperties
    End Function

    Friend Function DataTableCronoViewTypes() As IEnumerable(Of Type)
        Return GetType(DataTableCronoView) _
            .ConcreteTypes _
            .Where(Function(t) t.GetName IsNot Nothing) _
            .OrderBy(Function(t) t.GetName)
    End Function

End Class
