' transforma la hora offset en hora de sistema
' conversor a la hora local

<System.ComponentModel.Description("LocalDate")>
Friend Class LocalDateFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    ''' <summary>
    ''' Both functions shift a datetimeoffset to the server's offset at query time, read with
    ''' DATENAME(tzoffset, SYSDATETIMEOFFSET()), and then cast the result.
    ''' </summary>
    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Dim source = params.ElementAt(0)
        ' Casting to datetime drops the offset and keeps the shifted local clock time.
        Return $"CAST(SWITCHOFFSET({source},DATENAME(tzoffset,SYSDATETIMEOFFSET())) as datetime)"
    End Function

End Class

<System.ComponentModel.Description("LocalDatetimeOffset")>
Friend Class LocalDateTimeOffsetFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        Dim source = params.ElementAt(0)
        ' Keeps the datetimeoffset type, so the shifted value still carries its offset.
        Return $"CAST(SWITCHOFFSET({source},DATENAME(tzoffset,SYSDATETIMEOFFSET())) as datetimeoffset)"
    End Function

End Class
