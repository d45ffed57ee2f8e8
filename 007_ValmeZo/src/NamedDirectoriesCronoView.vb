' Lists Directories.NamedDirectories as a key/value table with one row per entry.
Imports Sydadex.Sql

<Name("Crono$named_directories")>
Friend Class NamedDirectoriesCronoView
	Inherits DataTableCronoView
	Implements MetadataCronoView

	Public Const ViewName As String = "crono.named_directories"
	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

	Public Const KeyColumnName As String = "key"
	Public Const ValueColumnName As String = "value"

	Public Overrides ReadOnly Property EmptyTable As DataTable
		Get
			Dim dt As New DataTable

			dt.AddColumn(Of String)(KeyColumnName)
			dt.AddColumn(Of String)(ValueColumnName)

			Return dt
		End Get
	End Property

	Public Overrides Function Table(context As TranspileContext) As System.Data.DataTable

		Dim dt = EmptyTable
		Dim enCtx = CType(context.EngineContext, EngineContext)

		' EmptyIfNull turns a null dictionary into no rows, so the result is then an empty table
		' that still has both columns.
		For Each pair In (Directories.NamedDirectories).EmptyIfNull
			dt.Rows.Add(pair.Key, pair.Value)
		Next

		Return dt

	End Function

End Class
