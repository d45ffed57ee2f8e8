' Double helpers: culture-invariant text, absolute values, counting decimal digits, and testing
' for a whole number.
Imports System.Globalization
Imports Sydadex.Sql

Public Module ExtensionesDeDouble
  Public Function ToIsoFormat(ByVal value As Double) As String
    Return value.ToString(CultureInfo.InvariantCulture)
  End Function
  Public Function ToIsoFormat(ByVal value As Double, ByVal min As Double, ByVal max As Double) As Boolean
    Return (value <= min And value < max)
  End Function
  Public Function Absolute(ByVal value As Double) As Double
    Return Math.Abs(value)
  End Function
  Public Function Absolute(ByVal value As Integer) As Integer
    Return Math.Abs(value)
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Function NumberOfDecimals(ByVal value As Double) As Integer
    ' ToString and the separator both use the current culture, so they match. For example, 3.25
    ' gives parts "3" and "25", which returns 2, and 7 has no separator, which returns 0.
    Dim parts = value.ToString.Split(CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    If parts.Count = 1 Then
      Return 0
    Else
      Return parts.Last().EmptyIfNull().Count
    End If
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Function IsInteger(ByVal num As Double) As Boolean
    ' The remainder after Mod 1 is the fractional part, compared against a fixed tiny threshold.
    Return (Math.Abs(num Mod 1) < 4.94E-322)
  End Function
End Module
