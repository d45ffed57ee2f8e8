' Formats TimeSpan values as clock-style durations or as a single coarse elapsed unit.
' RecomendendFormat picks the widest field from the total seconds, and ToDurationString applies
' that format, with optional fractional digits.
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql

Public Module ExtensionesDeTimeSpan

    Private Function RecomendendFormat(timeSpan As TimeSpan, numberOfMilliseconds As Int32) As String
        Dim format As String
        ' 86400 seconds is one day and 3600 one hour; e.g. 90 minutes (5400 s) takes hh:mm:ss and
        ' gives 01:30:00.
        If timeSpan.TotalSeconds >= 86400 Then
            format = "d'.'hh':'mm':'ss"
        ElseIf timeSpan.TotalSeconds >= 3600 Then
            format = "hh':'mm':'ss"
        Else
            format = "mm':'ss"
        End If

        ' The F specifiers drop trailing zeros, so the fraction shows only the significant digits
        ' up to numberOfMilliseconds.
        If numberOfMilliseconds > 0 AndAlso timeSpan.Milliseconds / Math.Pow(1, numberOfMilliseconds) > 0 Then
            format &= "'.'" & New String("F"c, numberOfMilliseconds)
        End If
        Return format
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToDurationString(timeSpan As TimeSpan) As String
        Return timeSpan.ToDurationString(0)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToDurationString(timeSpan As TimeSpan, numberOfMilliseconds As Int32) As String
        Dim format = RecomendendFormat(timeSpan, numberOfMilliseconds)
        Return timeSpan.ToString(format)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToElpasedTimeString(timeSpan As TimeSpan) As String
        ' Only the largest whole unit is shown; e.g. 26 hours gives the Days component 1 with the
        ' days literal, and the remaining hours are dropped.
        If timeSpan.TotalSeconds >= 86400 Then
            Return {timeSpan.ToString("%d"), DaysLowercase}.JoinSpace
        ElseIf timeSpan.TotalSeconds >= 3600 Then
            Return {timeSpan.ToString("%h"), HoursLowercase}.JoinSpace
        Else
            Return {timeSpan.ToString("%m"), MinutesLowerCase}.JoinSpace
        End If
    End Function
End Module
