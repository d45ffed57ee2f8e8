Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

''' <summary>
''' Vista base que materializa las propiedades serializables de los tipos
''' derivados de una jerarquía. Cada fila representa una propiedad de un
''' tipo concreto con su posición, tipo, valor por defecto y documentación.
''' 
''' Las subclases definen el tipo base, las exclusiones y la documentación
''' asociada a cada tipo.
''' </summary>
Public MustInherit Class TypePropertiesCronoView
	Inherits DataTableCronoView
	Implements MetadataCronoView
	Implements StableCronoView

	Protected MustOverride ReadOnly Property TypeColumnName As String
	Protected MustOverride Function Types() As IEnumerable(Of JsonDerivedTypeAttribute)
	Protected MustOverride Function Docs() As DescriptionDocument

	Protected Sub New()
	End Sub

	''' <summary>
	''' Devuelve los tipos derivados excluyendo los marcados con <see cref="ObsoleteAttribute"/>
	''' Suministra los <see cref="JsonDerivedTypeAttribute"/> ordenados por <see cref="JsonDerivedTypeAttribute.TypeDiscriminator"/>
	''' </summary>
	Public Shared Function DerivedTypes(baseType As Type, ParamArray excluded As Type()) As IEnumerable(Of JsonDerivedTypeAttribute)
		' Only attributes declared directly on the base type are read. Sorting uses the
		' discriminator's text, so "10" comes before "9".
		Return baseType.GetCustomAttributes(GetType(JsonDerivedTypeAttribute), False).Cast(Of JsonDerivedTypeAttribute) _
			.Where(Function(a) Not a.DerivedType.HasAttribute(Of ObsoleteAttribute) AndAlso Not excluded.Contains(a.DerivedType)) _
			.Select(Function(a) a) _
			.OrderBy(Function(a) a.TypeDiscriminator.ToString)
	End Function

	Public Overrides ReadOnly Property EmptyTable As DataTable
		Get
			Dim dt As New DataTable

			dt.AddColumn(Of String)(TypeColumnName)
			dt.AddColumn(Of Integer)("position")
			' Position stays null for properties the docs do not place.
			dt.Columns("position").AllowDBNull = True
			dt.AddColumn(Of String)("property_name")
			dt.AddColumn(Of String)("code_name")
			dt.AddColumn(Of String)("property_type")
			dt.AddColumn(Of String)("enum_values")
			dt.AddColumn(Of Boolean)("is_required")
			dt.AddColumn(Of String)("default_value")
			dt.AddColumn(Of Boolean)("is_encrypted")
			dt.AddColumn(Of String)("description")

			Return dt
		End Get
	End Property

	Public Overrides Function Table() As DataTable

		Dim dt = EmptyTable

		Dim document = Docs()

		For Each t In Types()
			Dim typeDiscriminator = t.TypeDiscriminator.ToString
			Dim docsSection = document?.Section(typeDiscriminator)

			' One default instance per type supplies the default_value of each property.
			Dim instance = t.DerivedType.InvokeConstructor

			Dim ordered As New List(Of (Position As Integer, Row As Object()))

			' Only writable serializable properties are listed, and JsonIgnore ones are skipped.
			For Each p In t.DerivedType.GetSerializableProperties.Where(Function(prop) prop.CanWrite AndAlso Not prop.HasAttribute(Of JsonIgnoreAttribute))

				' The kebab-case name is the docs key and fills property_name, while code_name
				' keeps the declared name.
				Dim propertyName = p.Name.ToKebabCase

				Dim pos = docsSection?.Position(propertyName)

				Dim propertyType = If(p.PropertyType.IsEnum, System.Enum.GetNames(p.PropertyType).Join(" | "), Nothing)

				Dim defaultValue = p.GetValue(instance)?.ToString

				Dim typeName = p.PropertyType.HumanName

				Dim isRequired = p.HasAttribute(Of RequiredAttribute)
				Dim isEncrypted = p.HasAttribute(Of JsonEncryptedAttribute)

				Dim description = docsSection?.Item(propertyName)
				' Undocumented properties sort with Integer.MaxValue, after documented ones, but
				' their position cell stays null. The array order must match the EmptyTable column
				' order.
				ordered.Add((pos.GetValueOrDefault(Integer.MaxValue), New Object() {typeDiscriminator, pos, propertyName, p.Name, typeName, propertyType, isRequired, defaultValue, isEncrypted, description}))
			Next

			' Sorting is per type, so types keep discriminator order, and ties keep reflection
			' order.
			For Each r In ordered.OrderBy(Function(o) o.Position)
				dt.Rows.Add(r.Row)
			Next

		Next

		Return dt

	End Function

End Class
