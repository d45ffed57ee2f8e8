' Supplies the file-store hierarchy to TypePropertiesCronoView, which builds the table itself. The
' hierarchy is given as its type column name, its documentation document and its list of derived
' types.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<Name("crono$file_store_type_properties")>
Public Class FileStoreTypePropertiesCronoView
	Inherits TypePropertiesCronoView

	Public Const ViewName As String = "crono.file_store_type_properties"
	Public Const FileStoreTypeColumnName As String = "file_store_type"
	Public Const PositionColumnName As String = "position"
	Public Const PropertyNameColumnName As String = "property_name"
	Public Const CodeNameColumnName As String = "code_name"
	Public Const PropertyTypeColumnName As String = "property_type"
	Public Const EnumValuesColumnName As String = "enum_values"
	Public Const IsRequiredColumnName As String = "is_required"
	Public Const DefaultValueColumnName As String = "default_value"
	Public Const IsEncryptedColumnName As String = "is_encrypted"
	Public Const DescriptionColumnName As String = "description"

	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

	Protected Overrides Function Docs() As DescriptionDocument
		' FileStoreTypesCronoView reads its descriptions from this same document, keyed by type
		' discriminator.
		Return CommonResources.FileStoreTypePropertiesDocs
	End Function

	''' <summary>
	''' The base EmptyTable uses this value as the first column, so that column is named
	''' file_store_type.
	''' </summary>
	Private _TypeColumnName As String = FileStoreTypeColumnName
	Protected Overrides ReadOnly Property TypeColumnName As String
		Get
			Return _TypeColumnName
		End Get
	End Property

	Protected Overrides Function Types() As IEnumerable(Of System.Text.Json.Serialization.JsonDerivedTypeAttribute)
		' The list is shared with FileStoreTypesCronoView, so both views cover the same types.
		' Obsolete derived types are left out, and the rest are ordered by discriminator.
		Return FileStoreTypesCronoView.FileStoreTypes()
	End Function

End Class
