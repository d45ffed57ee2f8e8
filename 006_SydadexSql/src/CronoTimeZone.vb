''' <summary>
''' Holds one time zone record and parses the full list from the embedded semicolon-separated
''' resource.
''' </summary>
<SDL("TIME ZONE")>
Public Class CronoTimeZone

    Public Property IanaCode As String
    Public Property StandardName As String
    Public Property DisplayName As String
    Public Property WindowsId As String


    Public Shared Iterator Function AllZones() As IEnumerable(Of CronoTimeZone)
        ' Trimming trailing whitespace keeps a final blank line from yielding a record, and
        ' Skip(1) drops the header row.
        For Each line In EmbeddedResources.WindowsTimeZones.TrimEndWhitespaces.Lines.Skip(1)
            Dim zonePart = line.Split(";")
            ' Fields are display name, IANA code, standard name, Windows id; a row with fewer than
            ' four fields throws.
            Dim displayName = zonePart.ElementAt(0)
            Dim ianaCode = zonePart.ElementAt(1)
            Dim standardName = zonePart.ElementAt(2)
            Dim windowsId = zonePart.ElementAt(3)
            Yield New CronoTimeZone With {
                .DisplayName = displayName,
                .IanaCode = ianaCode,
                .StandardName = standardName,
                .WindowsId = windowsId
            }
        Next
    End Function

End Class
