' Declares the tagged element types that describe charts, data columns and filters, and builds
' cube business items from a cube catalog. Each element class is marked with an SDL keyword and
' implements IInfoElement. DataColumnElement carries per-column display, filtering, summary and
' chart settings. CubeBusinessItem turns each cube item into a SQL expression over the catalog's
' full join query, and it recurses through subitems with the same catalog.
Imports Sydadex.Sql

<SDL("CHART")>
Public Class ChartElement
	Implements IInfoElement

	Public Property ChartType As ChartSerieSubtype
End Class

<SDL("DATA COLUMN")>
Public Class DataColumnElement
	Implements IInfoElement

	Public Sub New()
	End Sub

	Public Sub New(dc As DataColumn)
		Name = dc.ColumnName

		' The column name goes through Encorcheta and is then parsed as an expression with no
		' context, so Value reads that column by name.
		Value = dc.ColumnName.Encorcheta.ToExpression(Nothing)
	End Sub

	Public Property Name As String
	Public Property Value As IExpression

	<DontSerializeEmpty>
	Public Property Filters As IEnumerable(Of IQueryPredicateBase)
	<DontSerializeDefaultValue, DefaultValue(FilterType.Values)>
	Public Property FilterType As FilterType
	''' <summary>
	''' Each DefaultValue matches the property's initializer, so a property left at its initial
	''' value is omitted when serialized.
	''' </summary>
	<DontSerializeDefaultValue, DefaultValue(True)>
	Public Property AllowHeaderFiltering As Boolean = True
	Public Property AllowSorting As Boolean?

	<DontSerializeDefaultValue, DefaultValue(Alignment.Auto)>
	Public Property Alignment As Alignment = Alignment.Auto

	Public Property Format As String
	Public Property Currency As String

	<DontSerializeDefaultValue, DefaultValue(AggregationTypes.Default)>
	Public Property SummaryType As AggregationTypes = AggregationTypes.Default

	<DontSerializeEmpty>
	Public Property Stack As String

	<DontSerializeEmpty>
	Public Property ChartType As ChartSerieSubtype?
	<DontSerializeDefaultValue, DefaultValue(False)>
	Public Property SecondaryAxis As Boolean = False

	<DontSerializeDefaultValue, DefaultValue(True)>
	Public Property Visible As Boolean = True

	<DontSerializeDefaultValue, DefaultValue(0)>
	Public Property OrderByPosition As Integer
	<DontSerializeDefaultValue, DefaultValue(False)>
	Public Property IsDescending As Boolean
End Class

<SDL("DATA FILTER")>
Public Class FilterElement
	Implements IInfoElement

	Public Property Value As IExpression
End Class

<SDL("FINAL FILTER")>
Public Class FinalFilterElement
	Implements IInfoElement

	Public Property Name As String
	Public Property Value As IExpression
End Class

<SerializationPriority(SerializationPriorities.Low)>
Public Class CubeBusinessItem
	Inherits CommonBusinessItem

	Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
		MyBase.Catalog = catalog

		Me.Name = cubeItem.Name

		If cubeItem.Expression IsNot Nothing Then
			' Cube items are matched to join-query columns by alias, so an item with an expression
			' but no column of that alias cannot be defined and throws.
			Dim c2 = catalog.FullJoinQuery.Columns.FirstOrDefault(Function(col) col.Alias.EsIgualA(cubeItem.Name))

			If c2 Is Nothing Then
				Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
			End If

			Dim s3 As String

			' With one table, the column is read directly as alias.name, for example t plus item
			' name. Otherwise measures reuse the column's full expression, while other items take
			' the first table used by that expression.
			If catalog.Tables.Count = 1 Then
				s3 = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
			ElseIf cubeItem.IsMeasure Then
				s3 = $"{c2.Expression}"
			Else
				s3 = $"{c2.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
			End If

			' Measures are aggregated. With one table aliased t and a measure named Sales, the
			' definition becomes sum(t.Sales), with the name passed through EncorchetaSiToca.
			If cubeItem.IsMeasure Then
				s3 = $"sum({s3})"
			End If

			Me.Definition = s3.ToExpression(Nothing)
		End If

		If cubeItem.Expression.IsBusinessItem Then
			Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
		End If

		If cubeItem.Subitems IsNot Nothing Then
			Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
		End If
	End Sub
End Class
