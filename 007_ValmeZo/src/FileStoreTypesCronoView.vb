Imports Sydadex.Sql

''' <summary>
''' Tipos de almacenamiento de archivos disponibles.
''' Cada fila representa un tipo con su codename y descripción.
''' Las propiedades de configuración de cada tipo se consultan
''' en <see cref="FileStoreTypePropertiesCronoView"/>.
''' </summary>
<Name("crono$file_store_types")>
Public Class FileStoreTypesCronoView
	Inherits DataTableCronoView
	Implements MetadataCronoView
	Implements StableCronoView

	Public Const ViewName As String = "crono.file_store_types"
	Public Const FileStoreTypeColumnName As String = "file_store_type"
	Public Const CodeNameColumnName As String = "code_name"
	Public Const DescriptionColumnName As String = "description"

	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

	Public Sub New()
	End Sub

	Public Overrides ReadOnly Property EmptyTable As DataTable
		Get
			Dim table As New DataTable

			table.AddColumn(Of String)(FileStoreTypeColumnName)
			table.AddColumn(Of String)(CodeNameColumnName)
			table.AddColumn(Of String)(DescriptionColumnName)

			Return table
		End Get
	End Property

	''' <summary>
	''' There is one row per non-obsolete FileStore derived type, in discriminator order. The
	''' description is looked up by discriminator; if the docs section is missing, the cell is null.
	''' </summary>
	Public Overrides Function Table() As DataTable

		Dim tbl = EmptyTable

		Dim docs = CommonResources.FileStoreTypePropertiesDocs

		For Each t In FileStoreTypes()
			Dim typeDiscriminator = t.TypeDiscriminator.ToString

			tbl.Rows.Add(typeDiscriminator, t.DerivedType.Name, docs.Section(typeDiscriminator)?.Description)
		Next

		Return tbl

	End Function

	''' <summary>
	''' Shared with FileStoreTypePropertiesCronoView, so both views list the same types in the same
	''' order.
	''' </summary>
	Public Shared Function FileStoreTypes() As IEnumerable(Of System.Text.Json.Serialization.JsonDerivedTypeAttribute)
		Return TypePropertiesCronoView.DerivedTypes(GetType(FileStore))
	End Function

End Class
