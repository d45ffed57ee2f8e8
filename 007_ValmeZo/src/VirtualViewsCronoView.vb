' Lists the views created through virtual statements in the current engine context, one row per
' view with its schema, own name and full name. EmptyTable fixes those three String columns, so a
' context without such statements still yields a typed, empty table.
Imports Sydadex.Sql

<Sql.Name("Crono$virtual_views")>
Friend Class VirtualViewsCronoView
Inherits DataTableCronoView
Implements MetadataProjectCronoView, StableCronoView
Public Const ViewName As String = "crono.virtual_views"
Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()

Public Const SchemaNameColumnName As String = "schema_name"
Public Const ViewNameColumnName As String = "view_name"
Public Const FullNameColumnName As String = "full_name"

Public Overrides ReadOnly Property EmptyTable As DataTable
    Get
        Dim result As New DataTable()
        result.AddColumn(Of String)(SchemaNameColumnName)
        result.AddColumn(Of String)(ViewNameColumnName)
        result.AddColumn(Of String)(FullNameColumnName)
        Return result
    End Get
End Property

Public Overrides Function Table(context As TranspileContext) As DataTable
    Dim result = Me.EmptyTable
    Dim projectEngineContext = DirectCast(context.EngineContext, EngineContext)

    ' A null engine context or statement list gives no iterations and leaves the empty table;
    ' statements of any instruction type other than Create_View are skipped.
    For Each st In (projectEngineContext?.VirtualStatements).EmptyIfNull
        If Not st.VirtualStatementType = InstructionType.Create_View Then
            Continue For
        End If
        ' The last name part is the view's own name, while the schema and full name are stored as
        ' the statement holds them.
        result.Rows.Add(st.Name.Schema, st.Name.Parts.Last, st.Name.FullName)
    Next

    Return result
End Function

End Class
