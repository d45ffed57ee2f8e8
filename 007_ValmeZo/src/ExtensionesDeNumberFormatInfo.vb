' Builds a custom currency format string from a NumberFormatInfo. CurrencyPositivePattern and
' CurrencyNegativePattern are used as indexes into two template tables. In each template "$"
' stands for the symbol and "n" for the number mask, and the result is returned as one or two
' format sections.
Imports System
Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeNumberFormatInfo

    ' Tomado de Excel
    Private ReadOnly NegativePatternStrings() As String = New String() {"($n)", "-$n", "$-n", "$n-", "(n$)", "-n$", "n-$", "n$-", "-n $", "-$ n", "n $-", "$ n-", "$ -n", "n- $", "($ n)", "(n $)", "(n $)", "(n $)", "(n $)", "(n $)", "(n $)"}
    Private ReadOnly PositivePatterns() As String = New String() {"$n", "n$", "$ n", "n $"}

    ''' <summary>Para pasarle a DevExpress el formaro de los currencies personalizados que hemos definido en los formatos de idioma cuando DX no los reconoce</summary>
    <Extension()> _
    Public Function DisplayCurrencyPattern(nf As NumberFormatInfo) As String
        Dim actualNf = CurrentThread.CurrentCulture.NumberFormat
        ' A symbol equal to the current culture's gives the standard format, for example "C2" for
        ' two decimal digits.
        If nf.CurrencySymbol = actualNf.CurrencySymbol Then Return $"C{nf.CurrencyDecimalDigits}"

        Dim ZeroSequence As String = "#,0"
        ' With two digits the mask becomes "#,0.00"; with zero digits it stays "#,0".
        If nf.CurrencyDecimalDigits > 0 Then
            Dim FractionSeq As String = New String("0"c, nf.CurrencyDecimalDigits)
            ZeroSequence &= $".{FractionSeq}"
        End If

        ' Dots in the symbol are escaped so the formatter does not read them as a decimal point.
        Dim Symbol As String = nf.CurrencySymbol.Replace(".", "\.")
        ' ElementAt throws when the pattern index is beyond the table.
        Dim PositivePattern As String = ExtensionesDeNumberFormatInfo.PositivePatterns.ElementAt(nf.CurrencyPositivePattern)
        Dim NegativePattern As String = ExtensionesDeNumberFormatInfo.NegativePatternStrings.ElementAt(nf.CurrencyNegativePattern)

        ' "n" is replaced before "$", so an "n" inside the symbol is not swapped for the mask.
        Dim pp As String = PositivePattern.Replace("n", ZeroSequence).Replace("$", Symbol)
        ' Example: "€", two digits, positive "$n" and negative "-$n" give "€#,0.00;-€#,0.00"; only
        ' when stripping "-n" leaves the positive template is the single section returned.
        If NegativePattern.Replace("-n", "") = PositivePattern Then
            Return pp
        Else
            Dim np As String = NegativePattern.Replace("n", ZeroSequence).Replace("$", Symbol)
            Return $"{pp};{np}"
        End If

    End Function

End Module
