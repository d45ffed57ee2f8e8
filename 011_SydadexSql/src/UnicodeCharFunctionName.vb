' Generates SQL that turns a Unicode code point into its character. Code points above 65535 become
' a UTF-16 surrogate pair built from two nchar calls.
Imports System.ComponentModel

<Description("UnicodeChar")>
Friend Class UnicodeCharFunctionName
    Inherits CronoFunctionName

    Public Sub New(name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Dim value As String = params.Single
        ' The template is written in the expression language, parsed, and rendered for the SQL
        ' Server dialect, which translates if, int and %.
        Return $"if({value}>65535, nchar({HighSurrogateINT(value)})+nchar({LowSurrogateINT(value)}),nchar({value}))".ToExpression(Nothing).ToSQL(SqlDialect.SQLServer).EnUnaLinea

    End Function

    ''' <summary>
    ''' These shared helpers build the high and low halves of the UTF-16 surrogate-pair formula from
    ''' the code point's quotient and remainder by 1024.
    ''' </summary>
    Public Shared Function HighSurrogateINT(param As String) As String
        Return $"int(0xD7C0 + ({param} / 1024))"
    End Function
    Public Shared Function LowSurrogateINT(param As String) As String
        Return $"int(0xDC00 + ({param} % 1024))"
    End Function
End Class
