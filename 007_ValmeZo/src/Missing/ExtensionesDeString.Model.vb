Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

' Helpers the catalog, API and documentation files call on strings, string lists and dates.
Partial Public Module ExtensionesDeString

    ''' <summary>
    ''' The matches of the pattern in the text.
    ''' </summary>
    <Extension()>
    Public Function Matches(text As String, pattern As String, Optional options As RegexOptions = RegexOptions.None) As IEnumerable(Of Match)
        If text Is Nothing Then Return {}
        Return Regex.Matches(text, pattern, options).Cast(Of Match).ToList
    End Function

    ''' <summary>
    ''' The part of the text from start to end (end excluded); negative positions count from the end,
    ''' so Slice(1, -1) drops the first and last characters and Slice(-5) keeps the last five.
    ''' </summary>
    <Extension()>
    Public Function Slice(text As String, start As Integer, Optional [end] As Integer? = Nothing) As String
        If text Is Nothing Then Return Nothing
        Dim len = text.Length
        Dim s = If(start < 0, Math.Max(0, len + start), Math.Min(start, len))
        Dim e = If([end].HasValue, If([end].Value < 0, Math.Max(0, len + [end].Value), Math.Min([end].Value, len)), len)
        If e <= s Then Return String.Empty
        Return text.Substring(s, e - s)
    End Function

    ''' <summary>
    ''' The text without control characters other than tabs and line breaks.
    ''' </summary>
    <Extension()>
    Public Function QuitarCaracteresRaros(text As String) As String
        If text Is Nothing Then Return Nothing
        Return New String(text.Where(Function(c) Not Char.IsControl(c) OrElse c = vbCr OrElse c = vbLf OrElse c = vbTab).ToArray)
    End Function

    ''' <summary>The names of the {name} (or {name:format}) placeholders of the text, in order, each once.</summary>
    <Extension()>
    Public Function StringInterpolationVariablesNames(text As String) As List(Of String)
        Return Regex.Matches(text.EmptyIfNull, "\{([^{}:]+)(:[^{}]*)?\}").Select(Function(m) m.Groups(1).Value.Trim).Distinct.ToList
    End Function

End Module

Partial Public Module ExtensionesDeEnumerable

    <Extension()>
    Public Function ToLower(items As IEnumerable(Of String)) As IEnumerable(Of String)
        Return items.Select(Function(s) s?.ToLower)
    End Function

End Module

Partial Public Module ExtensionesDeDate

    ''' <summary>
    ''' The time elapsed since the date.
    ''' </summary>
    <Extension()>
    Public Function Duration(d As Date) As TimeSpan
        Return Date.Now - d
    End Function

End Module

Partial Public Module ExtensionesDeEnumerable

    ''' <summary>The items joined by OR (filter conditions).</summary>
    <Extension()>
    Public Function JoinOR(Of T)(items As IEnumerable(Of T)) As String
        Return String.Join(" OR ", items.EmptyIfNull)
    End Function

    ''' <summary>
    ''' The items in their natural (ascending) order.
    ''' </summary>
    <Extension>
    Public Function Ordered(Of T)(items As IEnumerable(Of T)) As IEnumerable(Of T)
        Return items.OrderBy(Function(i) i)
    End Function

End Module
