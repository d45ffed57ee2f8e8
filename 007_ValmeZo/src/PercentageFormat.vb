' Describes a serializable percentage column format whose only setting is the decimal count. That
' count is rendered as a .NET "P" specifier, a web percentage column, an Excel mask and a Dx
' "percent" format.
Imports Sydadex.Sql
' <summary>
' Clase de formato de porcentaje que es serializable
' </summary>
<SDL("PERCENTAGE FORMAT")>
<Description(GetType(Language.Literals), NameOf(Language.Literals.Percentage))>
Public Class PercentageFormat
  Implements IFormat

  Public Sub New()
  End Sub

  Public Sub New(numDecimals As Integer)
    NumberOfDecimals = numDecimals
  End Sub

  <DontSerializeDefaultValue>
  Public Property NumberOfDecimals As Integer

  Public Shared Function GetDisplayFormat(decimals As Integer) As String
    ' The .NET "P" specifier multiplies by 100 and appends the culture's percent sign.
    Return $"P{decimals}"
  End Function

#Region "IFormat"

  Function DisplayFormat() As String Implements IFormat.DisplayFormat
    Return GetDisplayFormat(NumberOfDecimals)
  End Function

  Function ToWebFormat() As ColumnFormatWeb Implements IFormat.ToWebFormat
    Return New ColumnFormatWeb With {.ColumnFormatType = ColumnFormatType.Percentage,
                                     .NumberDecimalDigits = NumberOfDecimals}
  End Function

  Public Function ToExcelFormat() As String Implements IFormat.ToExcelFormat
    ' Builds on NumberFormat without thousands separators, so 2 decimals give "0.00 %". The % sign
    ' makes Excel show the value multiplied by 100.
    Dim number As New NumberFormat(NumberOfDecimals) With {.ShowThousandsSeparator = False}
    Return $"{number.ToExcelFormat} %"
  End Function

  Public Function ToDxFormat() As Dictionary(Of String, Object) Implements IFormat.ToDxFormat
    Return "percent".ToDxFormat(NumberOfDecimals)
  End Function

#End Region

End Class
