' Extension helpers over ClosedXML: they map aggregation types to Excel totals-row functions, add
' or update workbook custom properties by name, and classify and read cell values as plain .NET
' objects.
Imports ClosedXML.Excel
Imports ValmeZo
Imports Sydadex.Sql
Public Module ExtensionesDeClosedXML
	<Runtime.CompilerServices.Extension>
	Public Function ToExcelAggregationFunction(aggregation As AggregationTypes) As XLTotalsRowFunction
		Select Case aggregation
			Case AggregationTypes.Min : Return XLTotalsRowFunction.Minimum
			Case AggregationTypes.Max : Return XLTotalsRowFunction.Maximum
			Case AggregationTypes.Count : Return XLTotalsRowFunction.Count
			Case AggregationTypes.Avg : Return XLTotalsRowFunction.Average
			Case AggregationTypes.Sum : Return XLTotalsRowFunction.Sum
		End Select
		' Any aggregation other than the five mapped above yields no totals function.
		Return XLTotalsRowFunction.None
	End Function

	<Runtime.CompilerServices.Extension>
	Public Sub AddOrReplace(Of T)(props As IXLCustomProperties, key As String, value As T)
		Dim current As IXLCustomProperty = Nothing
		' Names are matched with EsEquivalente rather than exact equality, and only the first
		' match is updated. With no match, the property is added.
		For Each k In props
			If k.Name.EsEquivalente(key) Then
				current = k
				Exit For
			End If
		Next
		If current Is Nothing Then
			props.Add(key, value)
		Else
			current.Value = value
		End If
	End Sub

	<Runtime.CompilerServices.Extension>
	Public Function IsDateTimeCell(cell As IXLCell) As Boolean
		Return cell.DataType = XLDataType.DateTime
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function IsCurrencyCell(cell As IXLCell) As Boolean
		' A number counts as currency only when its format string contains a dollar sign.
		Return cell.DataType = XLDataType.Number AndAlso cell.Style.NumberFormat.Format.Contains("$")
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function CellValue(cell As IXLCell) As Object
		Dim value = cell.Value
		' Blank cells and error cells both yield Nothing, as does any value kind not tested below.
		If value.IsBlank Or value.IsError Then
			Return Nothing
		ElseIf value.IsText Then
			Return value.GetText
		ElseIf value.IsNumber Then
			Return value.GetNumber
		ElseIf value.IsDateTime Then
			Return value.GetDateTime
		ElseIf value.IsBoolean Then
			Return value.GetBoolean
		ElseIf value.IsTimeSpan Then
			Return value.GetTimeSpan
		Else
			Return Nothing
		End If
	End Function

End Module
