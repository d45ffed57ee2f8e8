' Describes a serializable scientific-notation format with a decimal count. It is shown with the
' .NET "E" specifier, exported to Excel as a mantissa mask plus an exponent suffix, and sent to
' the web target as a default ColumnFormatWeb.
Imports Sydadex.Sql
' <summary>
' Clase de formato científico que es serializable
' </summary>
<SDL("SCIENTIFIC FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Scientific))>
Public Class ScientificFormat
  Implements IFormat

  Public Sub New()
  End Sub

  <DontSerializeDefaultValue>
  Public Property NumberOfDecimals As Integer

  Private Const ExcelScientificFormatSufix As String = "E+00"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return $"E{NumberOfDecimals}"
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb
  End Function

  Public Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    ' Separators are turned off before the suffix is appended, so 2 decimals give "0.00E+00".
    Dim number As New NumberFormat(NumberOfDecimals) With {.ShowThousandsSeparator = False}
    Return $"{number.ToExcelFormat}{ExcelScientificFormatSufix}"
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Throw New NotImplementedException
  End Function

End Class
