' Small numeric helpers for range checks, rounding down to a multiple, narrowing conversions, Unix
' time and zero-padded formatting.
Imports System.Runtime.CompilerServices

''' <summary>
''' Extension methods to other Type instances
''' </summary>
Public Module ExtensionesDeInteger

    <Extension()>
    Public Function IsBetween(ByVal i As Integer, ByVal min As Integer, ByVal max As Integer) As Boolean
        ' Both bounds are inclusive.
        Return min <= i And i <= max
    End Function

    <Extension()>
    Public Function ToChar(ByVal Ascii As Integer) As Char
        Return Convert.ToChar(Ascii)
    End Function

    <Extension()>
    Public Function RoundMultiple(ByVal num As Integer, ByVal multiple As Integer) As Integer
        ' The real quotient is floored, so 17 with multiple 5 gives 15, and -7 gives Floor(-1.4) *
        ' 5 = -10.
        Dim result As Integer = Math.Floor(num / multiple) * multiple
        Return result
    End Function

    <Extension()>
    Public Function ToInt(ByVal number As Long) As Integer
        ' Implicit narrowing conversion, so a Long outside the Integer range raises
        ' OverflowException.
        Return number
    End Function

    <Extension()>
    Public Function ToInt(ByVal number As Decimal) As Integer
        ' Convert.ToInt32 rounds halves to even: 2.5 gives 2 and 3.5 gives 4.
        Return Convert.ToInt32(number)
    End Function

    <Extension()>
    Public Function UnixEpochToDateTime(ByVal unixTime As Long) As Date
        ' The value is read as UTC seconds since the Unix epoch and returned in the machine's
        ' local time.
        Return DateTimeOffset.FromUnixTimeSeconds(unixTime).LocalDateTime
    End Function

    ''' <summary>
    ''' Gets the number in a string with at least mindigits, fill with zeros if neccesary
    ''' </summary>
    <Extension()>
    Public Function FormatWithDigits(ByVal num As Integer, ByVal minDigits As Integer) As String

        If num.ToString.Count > minDigits Then Return num.ToString

        ' "D" pads with leading zeros, so 42 with 5 digits gives "00042".
        Return num.ToString($"D{minDigits}".NoTranslate)
    End Function

    <Extension>
    Friend Function ZeroIfNull(ByVal i As Integer?) As Integer
        If i.HasValue Then Return i.Value

        Return 0
    End Function

End Module
