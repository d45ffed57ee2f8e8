''' <summary>
''' Arithmetic and comparison on the values expressions evaluate to, with SQL Server's rules:
''' a null operand (Nothing or DBNull) gives DBNull, + on text concatenates, integer operands
''' keep an integer result (integer division included), a date plus or minus a number moves by
''' days, text compares without case.
''' </summary>
Public Module Maths

    Public ReadOnly IntegerTypes As Type() = {GetType(Byte), GetType(SByte), GetType(Short), GetType(UShort), GetType(Integer), GetType(UInteger), GetType(Long), GetType(ULong)}
    Public ReadOnly UnsignedIntegerTypes As Type() = {GetType(Byte), GetType(UShort), GetType(UInteger), GetType(ULong)}
    Public ReadOnly RealTypes As Type() = {GetType(Single), GetType(Double), GetType(Decimal)}

    ''' <summary>A random lowercase hexadecimal text of the given length.</summary>
    Public Function CreateGuid(Optional length As Integer = 32) As String
        ' Each Guid in "N" format adds 32 hex digits, so the loop appends until there are enough
        ' and the Substring cuts to length; for example, 40 takes two Guids (64 digits) and keeps
        ' the first 40, and 0 gives an empty text.
        Dim sb As New Text.StringBuilder
        Do While sb.Length < length
            sb.Append(Guid.NewGuid.ToString("N"))
        Loop
        Return sb.ToString.Substring(0, length)
    End Function

    Public Function NewGuid() As String
        Return Guid.NewGuid.ToString
    End Function

    ''' <summary>The identity of this run of the program (the same value for the whole process).</summary>
    Public ReadOnly SessionGuid As String = Guid.NewGuid.ToString

    ''' <summary>
    ''' GetString picks each character from these 62 letters and digits.
    ''' </summary>
    Private Const PasswordChars As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"

    ''' <summary>A random text of letters and digits (cryptographic generator).</summary>
    Public Function RandomPassword(length As Integer) As String
        Return Security.Cryptography.RandomNumberGenerator.GetString(PasswordChars, length)
    End Function

    ''' <summary>A random lowercase hexadecimal text.</summary>
    Public Function RandomHex(length As Integer) As String
        Return Security.Cryptography.RandomNumberGenerator.GetHexString(length, lowercase:=True)
    End Function

    ''' <summary>A number, or a text that reads as one in the invariant culture.</summary>
    Public Function IsNumeric(value As Object) As Boolean
        If value Is Nothing OrElse value Is DBNull.Value Then Return False
        If IsNumber(value) Then Return True
        If TypeOf value Is String Then
            Dim d As Double
            ' NumberStyles.Float allows a sign, a decimal point, an exponent and surrounding
            ' spaces, but no thousands separator, so "1.5e3" reads as a number while "1,000" does
            ' not.
            Return Double.TryParse(CStr(value).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
        End If
        Return False
    End Function

    Private Function IsNumber(value As Object) As Boolean
        ' Boolean and Char are not in either list, so they never count as numbers here; ToNumber
        ' maps Boolean to 1 or 0 on its own.
        Return value IsNot Nothing AndAlso (IntegerTypes.Contains(value.GetType) OrElse RealTypes.Contains(value.GetType))
    End Function

    Private Function IsNull(value As Object) As Boolean
        Return value Is Nothing OrElse value Is DBNull.Value
    End Function

    Private Function IsInteger(value As Object) As Boolean
        Return value IsNot Nothing AndAlso IntegerTypes.Contains(value.GetType)
    End Function

    ''' <summary>An Integer when the value fits, a Long otherwise.</summary>
    Private Function NarrowInteger(value As Long) As Object
        ' Keeps small integer results as Integer: 5 + 7 gives Integer 12, while 3000000000 stays a
        ' Long.
        If value >= Integer.MinValue AndAlso value <= Integer.MaxValue Then Return CInt(value)
        Return value
    End Function

    ''' <summary>
    ''' Numbers pass through unchanged. Text that reads as an integer becomes Integer or Long, and
    ''' other numeric text becomes Double ("12" gives 12 and "1.5" gives 1.5; "1e3" fails the
    ''' integer parse and gives 1000.0). Any other value throws CronoException.
    ''' </summary>
    Private Function ToNumber(value As Object) As Object
        If IsNumber(value) Then Return value
        If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
        If TypeOf value Is String AndAlso IsNumeric(value) Then
            Dim s = CStr(value).Trim
            Dim l As Long
            If Long.TryParse(s, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, l) Then Return NarrowInteger(l)
            Return Double.Parse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        End If
        Throw New CronoException($"El valor '{value}' no es numérico.")
    End Function

    Private Function Arithmetic(v1 As Object, v2 As Object, opInteger As Func(Of Long, Long, Long), opDecimal As Func(Of Decimal, Decimal, Decimal), opDouble As Func(Of Double, Double, Double)) As Object
        Dim n1 = ToNumber(v1), n2 = ToNumber(v2)
        ' Integer operands are combined as Long and then narrowed, so Integer.MaxValue + 1 comes
        ' back as the Long 2147483648.
        If IsInteger(n1) AndAlso IsInteger(n2) Then Return NarrowInteger(opInteger(CLng(n1), CLng(n2)))
        ' A floating operand makes the whole operation Double. Otherwise at least one operand is
        ' Decimal, so 1 + 2.5D gives the Decimal 3.5.
        If TypeOf n1 Is Double OrElse TypeOf n2 Is Double OrElse TypeOf n1 Is Single OrElse TypeOf n2 Is Single Then Return opDouble(CDbl(n1), CDbl(n2))
        Return opDecimal(CDec(n1), CDec(n2))
    End Function

    ''' <summary>
    ''' The order of checks matters because date and time cases are settled before text. "2" + "3"
    ''' concatenates to "23", while "1" + 2 reaches Arithmetic and gives 3. "a" + 1 also reaches
    ''' Arithmetic, where ToNumber throws.
    ''' </summary>
    Public Function Addition(v1 As Object, v2 As Object) As Object
        If IsNull(v1) OrElse IsNull(v2) Then Return DBNull.Value
        ' AddDays takes fractions, so a date plus 1.5 moves forward 36 hours.
        If TypeOf v1 Is Date AndAlso IsNumber(v2) Then Return CDate(v1).AddDays(CDbl(v2))
        If IsNumber(v1) AndAlso TypeOf v2 Is Date Then Return CDate(v2).AddDays(CDbl(v1))
        If TypeOf v1 Is Date AndAlso TypeOf v2 Is TimeSpan Then Return CDate(v1).Add(CType(v2, TimeSpan))
        If TypeOf v1 Is TimeSpan AndAlso TypeOf v2 Is TimeSpan Then Return CType(v1, TimeSpan).Add(CType(v2, TimeSpan))
        ' A text or char followed by a date or any other non-number concatenates both ToString
        ' forms.
        If (TypeOf v1 Is String OrElse TypeOf v1 Is Char) AndAlso (TypeOf v2 Is String OrElse TypeOf v2 Is Char OrElse Not IsNumber(v2)) Then Return v1.ToString & v2.ToString
        If TypeOf v2 Is String AndAlso Not IsNumber(v1) Then Return v1.ToString & v2.ToString
        Return Arithmetic(v1, v2, Function(a, b) a + b, Function(a, b) a + b, Function(a, b) a + b)
    End Function

    Public Function Substraction(v1 As Object, v2 As Object) As Object
        If IsNull(v1) OrElse IsNull(v2) Then Return DBNull.Value
        If TypeOf v1 Is Date AndAlso IsNumber(v2) Then Return CDate(v1).AddDays(-CDbl(v2))
        ' Date minus date gives a Double count of days, so a gap of two and a half days gives 2.5.
        If TypeOf v1 Is Date AndAlso TypeOf v2 Is Date Then Return (CDate(v1) - CDate(v2)).TotalDays
        If TypeOf v1 Is Date AndAlso TypeOf v2 Is TimeSpan Then Return CDate(v1).Subtract(CType(v2, TimeSpan))
        Return Arithmetic(v1, v2, Function(a, b) a - b, Function(a, b) a - b, Function(a, b) a - b)
    End Function

    Public Function Multiply(v1 As Object, v2 As Object) As Object
        If IsNull(v1) OrElse IsNull(v2) Then Return DBNull.Value
        Return Arithmetic(v1, v2, Function(a, b) a * b, Function(a, b) a * b, Function(a, b) a * b)
    End Function

    Public Function Divide(v1 As Object, v2 As Object) As Object
        If IsNull(v1) OrElse IsNull(v2) Then Return DBNull.Value
        ' When both operands are integers, \ truncates toward zero: 7 / 2 gives 3 and -7 / 2 gives
        ' -3. A Double operand makes the division real, so 7 / 2.0 gives 3.5.
        Return Arithmetic(v1, v2, Function(a, b) a \ b, Function(a, b) a / b, Function(a, b) a / b)
    End Function

    ''' <summary>A number of bytes, seconds... divided as reals (the extension form, x.Divide(y)).</summary>
    <Runtime.CompilerServices.Extension> Public Function Divide(value As Long, divisor As Double) As Double
        ' Both operands are taken as Double, so 3.Divide(2) gives 1.5 instead of truncating.
        Return value / divisor
    End Function

    <Runtime.CompilerServices.Extension> Public Function Divide(value As Double, divisor As Double) As Double
        Return value / divisor
    End Function

    Public Function Negation(value As Object) As Object
        ' Nothing stays Nothing here, although Multiply would turn it into DBNull. Undefined also
        ' passes through unchanged.
        If value Is Nothing Then Return Nothing
        If value Is DBNull.Value OrElse value Is Undefined.Value Then Return value
        ' Multiplying by -1 reuses the number conversions, so "5" gives the Integer -5 and
        ' non-numeric text throws.
        Return Multiply(-1, value)
    End Function

    ''' <summary>
    ''' Compares two non-null values: numbers by value whatever their types, dates as dates,
    ''' text without case, and a text against a number as a number when it reads as one.
    ''' </summary>
    Public Function Compare(v1 As Object, v2 As Object) As Integer
        ' AndAlso binds tighter than OrElse, so this tests (v1 numeric-like and v2 numeric-like)
        ' or (v2 a number and v1 numeric text). As a result "10" against 9 compares as numbers and
        ' is greater, and True equals 1.
        If (IsNumber(v1) OrElse TypeOf v1 Is Boolean) AndAlso (IsNumber(v2) OrElse TypeOf v2 Is Boolean OrElse IsNumeric(v2)) OrElse
           IsNumber(v2) AndAlso IsNumeric(v1) Then
            Dim n1 = ToNumber(v1), n2 = ToNumber(v2)
            If TypeOf n1 Is Double OrElse TypeOf n2 Is Double OrElse TypeOf n1 Is Single OrElse TypeOf n2 Is Single Then Return CDbl(n1).CompareTo(CDbl(n2))
            Return CDec(n1).CompareTo(CDec(n2))
        End If
        ' Text facing a date is turned into a date first, so the pair then reaches the same-type
        ' IComparable step below.
        If TypeOf v1 Is Date AndAlso TypeOf v2 Is String Then v2 = CStr(v2).ToDate
        If TypeOf v2 Is Date AndAlso TypeOf v1 Is String Then v1 = CStr(v1).ToDate
        If TypeOf v1 Is String OrElse TypeOf v2 Is String OrElse TypeOf v1 Is Char OrElse TypeOf v2 Is Char Then
            ' The comparison is ordinal and ignores case, so "abc" equals "ABC" and order follows
            ' code points, not culture. "abc" against 1 lands here as text.
            Return String.Compare(v1.ToString, v2.ToString, StringComparison.OrdinalIgnoreCase)
        End If
        ' Both values must share one exact type. A Date against a TimeSpan falls through to Equals
        ' and then throws.
        If TypeOf v1 Is IComparable AndAlso v1.GetType Is v2.GetType Then Return CType(v1, IComparable).CompareTo(v2)
        If v1.Equals(v2) Then Return 0
        Throw New CronoException($"No se pueden comparar los valores '{v1}' y '{v2}'.")
    End Function

    Public Function AreEqual(v1 As Object, v2 As Object) As Boolean
        ' Every comparison helper inherits Compare's rules, so "1" equals 1, and a pair Compare
        ' cannot order throws instead of returning False.
        Return Compare(v1, v2) = 0
    End Function

    Public Function AreNotEqual(v1 As Object, v2 As Object) As Boolean
        Return Compare(v1, v2) <> 0
    End Function

    Public Function LessThan(v1 As Object, v2 As Object) As Boolean
        Return Compare(v1, v2) < 0
    End Function

    Public Function LessOrEqualThan(v1 As Object, v2 As Object) As Boolean
        Return Compare(v1, v2) <= 0
    End Function

    Public Function GreaterThan(v1 As Object, v2 As Object) As Boolean
        Return Compare(v1, v2) > 0
    End Function

    Public Function GreaterOrEqualThan(v1 As Object, v2 As Object) As Boolean
        Return Compare(v1, v2) >= 0
    End Function

    ''' <summary>The smaller of two values; a null one gives the other.</summary>
    Public Function Min(v1 As Object, v2 As Object) As Object
        ' When both values are null, v2 (null) comes back. On a tie Min keeps v1, and Max below
        ' does the same.
        If IsNull(v1) Then Return v2
        If IsNull(v2) Then Return v1
        Return If(Compare(v1, v2) <= 0, v1, v2)
    End Function

    ''' <summary>The greater of two values; a null one gives the other.</summary>
    Public Function Max(v1 As Object, v2 As Object) As Object
        If IsNull(v1) Then Return v2
        If IsNull(v2) Then Return v1
        Return If(Compare(v1, v2) >= 0, v1, v2)
    End Function

End Module
