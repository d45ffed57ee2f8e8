' Lists the columns of every crono view, one row per column with schema, view name, full name,
' 1-based position and a documented description. Table creates each concrete ICronoView type to
' read its ColumnNames. It splits the name from GetName into schema and view parts and reads
' column descriptions from the crono views document under the full name. ToSecureLower is also
' used by CronoViewPropertiesCronoView, so view names match across these views.
Imports System.Linq
Imports Sydadex.Sql

<Name("crono$crono_view_columns")>
Public Class CronoViewColumnsCronoView
    Inherits DataTableCronoView
    Implements StableCronoView
    Implements MetadataCronoView

    Public Const ViewName As String = "crono.crono_view_columns"
    Public Const SchemaNameColumnName As String = "schema_name"
    Public Const ViewNameColumnName As String = "view_name"
    Public Const FullNameColumnName As String = "full_name"
    Public Const PositionColumnName As String = "position"
    Public Const ColumnNameColumnName As String = "column_name"
    Public Const DescriptionColumnName As String = "description"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim table As New DataTable
            table.AddColumn(Of String)(SchemaNameColumnName)
            table.AddColumn(Of String)(ViewNameColumnName)
            table.AddColumn(Of String)(FullNameColumnName)
            table.AddColumn(Of Integer)(PositionColumnName)
            table.AddColumn(Of String)(ColumnNameColumnName)
            table.AddColumn(Of String)(DescriptionColumnName)
            Return table
        End Get
    End Property

    Public Overrides Function Table(context As TranspileContext) As DataTable
        Dim result = EmptyTable
        Dim doc = CommonResources.CronoViewsDocs

        For Each viewType In CronoViewsTypes

            ' Each view type is built with its parameterless constructor; a Nothing column list
            ' counts as empty, and views with no columns add no rows.
            Dim columns = CType(viewType.InvokeConstructor(), ICronoView).ColumnNames.EmptyIfNull.ToList
            If Not columns.Any Then Continue For

            Dim name = viewType.GetName
            ' A name like Crono$Actions gives schema crono and view actions; with no $, both parts
            ' are the whole name.
            Dim schemaName = name.Split("$").First.ToLower
            Dim viewName = ToSecureLower(name.Split("$").Last)
            Dim fullName = $"{schemaName}.{viewName}"
            Dim viewDoc = doc.Section(fullName)

            ' Positions start at 1 and follow the order of ColumnNames.
            Dim order = 1
            For Each columnName As String In columns
                ' If the document has no section for the view, every one of its columns gets a
                ' Nothing description.
                result.Rows.Add(schemaName, viewName, fullName, order, columnName, viewDoc?.Item(columnName))
                order += 1
            Next

        Next

        Return result
    End Function

    Friend Shared ReadOnly Property CronoViewsTypes As IEnumerable(Of Type)
        Get
            Return GetType(ICronoView) _
                .ConcreteTypes _
                .Select(Function(viewType) viewType) ' Esto rompe la referencia al tipo
        End Get
    End Property

    ''' <summary>
    ''' Lowercases only the first letter, and only when it is the sole uppercase letter. Actions
    ''' becomes actions, while DataTable and crono_views come back unchanged. A one-character name
    ''' is always lowercased.
    ''' </summary>
    Friend Shared Function ToSecureLower(name As String) As String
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
