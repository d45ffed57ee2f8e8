' Converts time zones between Windows and IANA identifiers and keeps the original zone or Id when
' no mapping exists.
Imports Sydadex.Sql

Public Module ExtensionesDeTimeZone

    <Runtime.CompilerServices.Extension>
    Public Function IanaCode(tz As TimeZoneInfo) As String
        Dim code = tz.Id
        Dim tempCode As String = Nothing
        TimeZoneInfo.TryConvertWindowsIdToIanaId(code, tempCode)
        ' When the Id has no Windows-to-IANA mapping, e.g. it is already IANA, the original Id is
        ' returned.
        Return IfIsNull(tempCode, code)
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function ToWindowsTimeZone(tz As TimeZoneInfo) As TimeZoneInfo
        If tz.HasIanaId Then
            Dim windowsId As String = Nothing
            If TimeZoneInfo.TryConvertIanaIdToWindowsId(tz.Id, windowsId) Then
                tz = TimeZoneInfo.FindSystemTimeZoneById(windowsId)
            End If
        End If
        Return tz
    End Function
End Module
