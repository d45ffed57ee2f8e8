' Catalogs every concrete crono view type, one row each with schema, view name, full name,
' category, stability flag, assembly, base type name and description. Table takes each type's name
' from GetName and splits it at $. It asks Sydadex.Sql.Language for the category and reads the
' description from the crono views document under the full name. Its private ToSecureLower has the
' same logic as CronoViewColumnsCronoView.ToSecureLower; the two must stay in step or full_name
' values would differ between the views.
Imports System.Linq
Imports Sydadex.Sql

<Name("crono$crono_views")>
Public Class CronoViewsCronoView
    Inherits DataTableCronoView
    Implements StableCronoView
    Implements MetadataCronoView

    Public Const ViewName As String = "crono.crono_views"
    Public Const SchemaNameColumnName As String = "schema_name"
    Public Const ViewNameColumnName As String = "view_name"
    Public Const FullNameColumnName As String = "full_name"
    Public Const CategoryColumnName As String = "category"
    Public Const IsStableColumnName As String = "is_stable"
    Public Const AssemblyColumnName As String = "assembly"
    Public Const BaseTypeColumnName As String = "base_type"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable
            table.AddColumn(Of String)(SchemaNameColumnName)
            table.AddColumn(Of String)(ViewNameColumnName)
            table.AddColumn(Of String)(FullNameColumnName)
            table.AddColumn(Of String)(CategoryColumnName)
            table.AddColumn(Of Boolean)(IsStableColumnName)
            table.AddColumn(Of String)(AssemblyColumnName)
            table.AddColumn(Of String)(BaseTypeColumnName)
            table.AddColumn(Of String)(DescriptionColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable

        Dim views = EmptyTable
        Dim doc = CommonResources.CronoViewsDocs

        For Each viewType In CronoViewsTypes
            Dim name = viewType.GetName
            ' For crono$crono_views this yields schema crono, view crono_views and full name
            ' crono.crono_views.
            Dim schemaName = name.Split("$").First.ToLower
            Dim viewName = ToSecureLower(name.Split("$").Last)
            Dim fullName = $"{schemaName}.{viewName}"
            ' Stability is a marker: a view counts as stable only if it implements
            ' StableCronoView.
            Dim isStable = viewType.Implements(Of StableCronoView)
            Dim category = Sydadex.Sql.Language.GetCronoViewCategory(viewType)
            Dim assembly = viewType.Assembly.AssemblyName
            ' BaseType is read with ?., so a type without a base gives Nothing instead of failing.
            Dim baseType = viewType.BaseType?.Name
            ' Views without a section in the document get a Nothing description.
            Dim description = doc.Section(fullName)?.Description

            views.Rows.Add(schemaName, viewName, fullName, category, isStable, assembly, baseType, description)
        Next

        Return views
    End Function

    Friend Shared ReadOnly Property CronoViewsTypes As IEnumerable(Of Type)
        Get
            Return GetType(ICronoView) _
                .ConcreteTypes _
                .Select(Function(viewType) viewType) ' Esto rompe la referencia al tipo
        End Get
    End Property

    ''' <summary>
    ''' Lowercases the first character only when no later character is uppercase, so Dialects
    ''' becomes dialects and DataTable stays DataTable.
    ''' </summary>
    Private Shared Function ToSecureLower(name As String) As String
        If String.IsNullOrEmpty(name) Then Return name
        If name.Length < 2 Then Return name.ToLower

        Dim startsWithUppercase As Boolean = Char.IsUpper(name(0))
        Dim restAllUppercase As Boolean = name.Skip(1).All(Function(c) Not Char.IsUpper(c))

        If startsWithUppercase AndAlso restAllUppercase Then
            Return name(0).ToString.ToLower & name.Substring(1)
        End If

        Return name
    End Function

End Class
