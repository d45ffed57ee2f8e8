' Describes a serializable number column format with a decimal count and a thousands-separator
' flag, whose defaults are 0 and True. GetDisplayFormat and ToExcelFormat turn these settings into
' .NET and Excel masks, and CurrencyFormat, PercentageFormat and ScientificFormat reuse this Excel
' mask.
Imports Sydadex.Sql
' <summary>
' Clase de formato de número que es serializable
' </summary>
<SDL("NUMBER FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Number))>
Public Class NumberFormat
  Implements IFormat

  Public Sub New()
    ShowThousandsSeparator = True
  End Sub

  Public Sub New(numDecimals As Integer)
    ShowThousandsSeparator = True
    NumberOfDecimals = numDecimals
  End Sub

  <DontSerializeDefaultValue>
  Public Property NumberOfDecimals As Integer

  <DontSerializeDefaultValue>
  <DefaultValue(True)>
  Public Property ShowThousandsSeparator As Boolean

  Public Shared Function GetDisplayFormat(decimals As Integer, showSeparator As Boolean) As String
    Dim f As String = "N"
    ' The .NET standard "N" specifier adds group separators and "F" does not, so 2 decimals give
    ' "N2" or "F2".
    If Not showSeparator Then f = "F"
    Return $"{f}{decimals}"
  End Function

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return GetDisplayFormat(NumberOfDecimals, ShowThousandsSeparator)
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb With {.ColumnFormatType = ColumnFormatType.Number,
                                     .NumberDecimalDigits = NumberOfDecimals,
                                     .ShowThousandsSeparator = ShowThousandsSeparator}
  End Function

  Public Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    Dim excelFormatMask As String = String.Empty

    If ShowThousandsSeparator Then
      ' One comma in the integer part of the mask is enough for Excel to group every thousand.
      excelFormatMask = "#,##"
    End If

    excelFormatMask &= "0"

    ' A count of zero or less adds no decimal part. With the separator, 3 decimals give
    ' "#,##0.000", and without it, 0 decimals give "0".
    If NumberOfDecimals > 0 Then
      excelFormatMask &= "." & New String("0"c, NumberOfDecimals)
    End If

    Return excelFormatMask
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Return "fixedPoint".ToDxFormat(NumberOfDecimals)
  End Function

End Class
