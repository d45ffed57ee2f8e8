Imports System.Text.Json
Imports Sydadex.Sql

''' <summary>
''' Materializa el catálogo de funciones del lenguaje Crono (<see cref="Sql.Language.AllFunctionNameTypes"/>) para su consulta desde las consultas del propio DSL.
''' Para cada función registrada se expone su nombre (lowercase-kebab), su categoría, las sinonimias declaradas y su descripción
''' </summary>
<Name("Crono$functions")>
Public Class FunctionsCronoView
	Inherits DataTableCronoView
	Implements StableCronoView
	Implements MetadataCronoView

	Public Const ViewName As String = "crono.functions"
	Public Const FunctionNameColumnName As String = "function_name"
	Public Const CategoryColumnName As String = "category"
	Public Const SynonymsColumnName As String = "synonyms"
	Public Const DescriptionColumnName As String = "description"

	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

	Public Overrides ReadOnly Property EmptyTable As DataTable
		Get
			Dim tbl As New DataTable

			tbl.AddColumn(Of String)(FunctionNameColumnName)
			tbl.AddColumn(Of String)(CategoryColumnName)
			tbl.AddColumn(Of String)(SynonymsColumnName)
			tbl.AddColumn(Of String)(DescriptionColumnName)

			Return tbl
		End Get
	End Property

	Public Overrides Function Table() As DataTable

		Dim tbl = EmptyTable

		Dim docs = CommonResources.FunctionsDocs

		' Hidden, obsolete and unnamed functions are excluded. Rows sort by category, then by
		' name.
		Dim fnTypes = Sydadex.Sql.Language.AllFunctionNameTypes _
			.Where(Function(fn) Not fn.Implements(Of Sql.HiddenFeature) And Not fn.HasAttribute(Of ObsoleteAttribute) And fn.GetDescription IsNot Nothing) _
			.Select(Function(fn) fn) _
			.OrderBy(Function(fn) Sydadex.Sql.Language.GetFunctionCategory(fn.GetDescription).ToString) _
			.ThenBy(Function(fn) fn.GetDescription)

		For Each fn In fnTypes

			' The lowercased name is the key into the category's docs section. A missing section
			' or entry leaves the description null.
			Dim fnName = fn.GetDescription.ToLower
			' Synonyms are joined with " | " and lowercased. Functions without the attribute get
			' null.
			Dim synonyms = fn.GetAttribute(Of SynonymsAttribute)?.Synonyms.Join(" | ").ToLower
			Dim category = Sydadex.Sql.Language.GetFunctionCategory(fnName).ToString
			Dim description = docs.Section(category)?.Item(fnName)

			tbl.Rows.Add(fnName, category, synonyms, description)

		Next fn

		Return tbl

	End Function

End Class
