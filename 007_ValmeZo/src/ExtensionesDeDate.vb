' Date helpers: string formats for file names, ISO text and local or Spanish display, checks for
' time parts and the default (minimum) date, day counts relative to now, and ISO-8601 week
' numbering. The week functions build on each other: Monday finds the week start, Thursday is
' three days later, and the ISO year and week number both come from that Thursday. TimeSpan
' helpers block the calling thread for the span's length.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Public Module ExtensionesDeDate
    <Extension>
    Public Function ToValidFilename([date] As Date) As String
        Return [date].ToString("yyyy-MM-ddTHH-mm-ss")
    End Function

    <Extension>
    Public Function MonthName([date] As Date) As String
        Return OnlyMonthName([date]) & " " & [date].Year
    End Function

    <Extension>
    Public Function OnlyMonthName([date] As Date) As String
        Return [date].ToString("MMMM").CapitalizeFirstLetter
    End Function

    <Extension>
    Public Function HasTime([date] As Date) As Boolean
        ' TotalSeconds keeps fractions, so any non-midnight time, even a few milliseconds, counts
        ' as having a time.
        Return [date].TimeOfDay.TotalSeconds <> 0
    End Function

    <Extension>
    Public Function NullIfMinDate([date] As Date) As Date?
        ' A Date can't be Nothing, so IsMinDate compares with the default value, Date.MinValue,
        ' which marks "no date".
        If [date].IsMinDate Then
            Return Nothing
        Else
            Return [date]
        End If
    End Function

    <Extension>
    Public Function NowIfMinDate([date] As Date) As Date
        If [date].IsMinDate Then
            Return Date.Now
        Else
            Return [date]
        End If
    End Function

    <Extension>
    Public Function DaysPending(initialDate As Date) As Double
        ' Positive for future dates, e.g. a date three days ahead gives about 3.
        Return -DaysAgo(initialDate)
    End Function

    <Extension>
    Public Function DaysAgo(initialDate As Date) As Double
        Return Date.Now.Subtract(initialDate).TotalDays
    End Function

    <Extension>
    Public Function IsToday(initialDate As Date) As Boolean
        Return TruncateTime(initialDate) = TruncateTime(Date.Now)
    End Function

    <Extension>
    Function DatesBetween(d1 As Date, d2 As Date) As IEnumerable(Of Date)
        'http://stackoverflow.com/questions/1021732/how-can-i-get-all-the-dates-between-from-datetime-and-to-datetime-with-c

        Dim first = If(d1 > d2, d2, d1)
        ' Ordering the arguments makes the result the same whichever way they are passed.
        Dim last = If(d1 > d2, d1, d2)

        Dim all As New List(Of Date)
        Dim d As Date = first
        ' Do...Loop Until runs the body first, so equal inputs still yield one date; both ends are
        ' included and any time of day is carried to every entry.
        Do
            all.Add(d)
            d = d.AddDays(1)
        Loop Until d > last

        Return all
    End Function

    <Extension>
    Public Function ToIsoFormat(ByVal value As Date) As String
        Return value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension>
    Public Function FromTimestampToDate(timestampDate As Integer) As Date
        ' Adds the seconds to the day parsed from the epoch text.
        Return "1970-01-01".ToDate.AddSeconds(timestampDate)
    End Function

    <Extension>
    Public Function ToYYYYWWW(value As Date) As String
        Return String.Concat(IsoWeekYear(value), "-W", IsoWeek(value).ToString("D2"))
    End Function

    <Extension>
    Public Function ToHHMMSS(d As Date) As String
        Return d.ToString("HHmmss")
    End Function

    <Extension>
    Public Function ToYYYYMMDDTHHMMSS(d As Date) As String
        Return d.ToYYYYMMDD & "T" & d.ToString("HHmmss")
    End Function

    <Extension>
    Public Function ToIsoFormatWithTime(value As Date) As String
        Return value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension>
    Public Function ToIsoFormatWithMilliseconds(value As Date) As String
        Return value.ToString("yyyy-MM-dd HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension>
    Public Function IsDateWithTime(value As Date) As Boolean
        Dim zeroTimeSpan As New TimeSpan(hours:=0, minutes:=0, seconds:=0)
        Return value.TimeOfDay <> zeroTimeSpan OrElse value.Millisecond <> 0
    End Function

    <Extension>
    Public Function IsoDateForFilename(d As Date) As String
        Return d.IsoDate.Replace(":", String.Empty)
    End Function

    <Extension>
    Public Function ToStringMs(t As Date) As Boolean
        ' True only for the default date, like IsMinDate.
        Return t = Nothing
    End Function

    <Extension>
    Public Function ToStringMs(final As Date, init As Date) As String
        ' The default date on either side means "not measured", so nothing is shown.
        If init = Nothing Or final = Nothing Then
            Return String.Empty
        End If
        ' final minus init, so a final earlier than init gives a negative count.
        Dim msec = (final - init).TotalMilliseconds.RoundDouble(0)

        Return String.Format("{0} ms", msec)
    End Function

    <Extension>
    Public Function ToSpanishDateTimeString(t As Date) As String
        Dim cultureInfo As New System.Globalization.CultureInfo("es-ES")
        Dim dateTimeFormatInfo As System.Globalization.DateTimeFormatInfo = cultureInfo.DateTimeFormat
        ' Date-only values use the short pattern so no midnight time is printed.
        Dim format As String = If(t.HasTime, "G", "d")
        Return t.ToString(format, dateTimeFormatInfo)
    End Function

    <Extension>
    Public Function ToLocalDateTimeString(t As Date) As String
        If Not t.HasTime Then
            Return t.ToLocalDateString
        End If

        Return t.ToString("G")
    End Function

    <Extension>
    Public Function ToLocalDateString([date] As Date) As String
        Return [date].ToString("d")
    End Function

    <Extension>
    Public Function ToLongLocalDateString([date] As Date) As String
        Return [date].ToString("D")
    End Function

    <Extension>
    Public Function ToLongLocalDateStringWithoutWeekDay([date] As Date) As String
        ' Keeps the text after the last comma of the long pattern; where that pattern has no comma
        ' the whole string is kept.
        Return [date].ToLongLocalDateString.Split(",", StringSplitOptions.None).Last.TrimAllWhitespace
    End Function

    <Extension>
    Public Function ToShortLocalDateString([date] As Date) As String
        Return [date].ToString("d MMM yyyy")
    End Function

    <Extension>
    Function NullableDateTime([date] As DateTimeOffset?) As DateTime?
        If [date].HasValue Then
            ' Takes the clock time as stored in the offset value, without converting to local time
            ' as ToDateTime does.
            Return [date].Value.DateTime
        Else
            Return Nothing
        End If
    End Function

    <Extension>
    Public Function Monday(d As Date) As Date
        'http://stackoverflow.com/questions/5588729/calculating-iso-8601-week-number-in-net
        If d.DayOfWeek = DayOfWeek.Monday Then
            Return d.TruncateTime
        Else
            Return d.AddDays(-1).Monday
        End If
    End Function

    <Extension>
    Public Function Thursday(d As Date) As Date
        'http://stackoverflow.com/questions/5588729/calculating-iso-8601-week-number-in-net
        Return d.Monday.AddDays(3)
    End Function

    <Extension>
    Public Function IsoWeekYear(d As Date) As Integer
        ' A late-December week whose Thursday falls in January belongs to the next year, and the
        ' reverse for early January.
        Return d.Thursday.Year
    End Function

    <Extension>
    Public Function IsoWeek(d As Date) As Integer
        'http://stackoverflow.com/questions/5588729/calculating-iso-8601-week-number-in-net
        Dim thursdayOfWeek = d.Thursday
        Dim iso = thursdayOfWeek.Year
        ' Counts the Thursdays from January 1 of the Thursday's year up to that Thursday; if
        ' January 1 is itself a Thursday, that week is week 1.
        Return Range(370, 0).Select(Function(n) New With {n, .day = New Date(iso, 1, 1).AddDays(n)}) _
            .Where(Function(a) a.day <= thursdayOfWeek And a.day.DayOfWeek = DayOfWeek.Thursday).Count
    End Function

    <Extension>
    Public Function IsMinDate(d As Date) As Boolean
        Return d = Nothing
    End Function

    <Extension>
    Public Sub Sleep(ts As TimeSpan)
        ' CInt throws OverflowException for spans beyond Int32 milliseconds, about 24.8 days.
        Threading.Thread.Sleep(CInt(ts.TotalMilliseconds))
    End Sub

    <Extension>
    Public Sub Beep(ts As TimeSpan, frequency As Integer)
        Console.Beep(frequency, CInt(ts.TotalMilliseconds))
        ' After the beep the thread sleeps for the same length again, so the call lasts about
        ' twice the span.
        System.Threading.Thread.Sleep(CInt(ts.TotalMilliseconds))
    End Sub

    <Extension>
    Public Function FirstDayOfTheMonth(d As Date) As Date
        Return New Date(d.Year, d.Month, 1)
    End Function

    <Extension>
    Public Function TimeSpanElapsed(d As Date) As TimeSpan
        Return Date.Now.Subtract(d)
    End Function

    <Extension>
    Public Function ToDateTime([date] As DateTimeOffset) As DateTime
        ' Converts to the local zone before dropping the offset, so the clock time can differ from
        ' the stored one.
        Return [date].ToLocalTime().DateTime
    End Function

    <Extension>
    Public Function ToDate([date] As DateTimeOffset) As DateTime
        Return ToDateTime([date]).TruncateTime
    End Function
End Module
