Imports System.ComponentModel

''' <summary>
''' Formats a date argument as an eight-character string with SQL Server CONVERT style 112: year,
''' month and day digits without separators.
''' </summary>
<Description("yyyymmdd")>
Friend Class YyyymmddFunctionName
    Inherits CronoFunctionName
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Return $"CONVERT(CHAR(8),{params.Single},112)"
    End Function

End Class
