' Display and comparison helpers for System.Version. They treat trailing zero parts and
' unspecified parts (-1) as if they were absent.
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeVersion

    <Extension()>
    Public Function DisplayString(version As Version) As String
        If version Is Nothing Then Return "?"
        If version.Revision > 0 Then Return version.ToString(4)
        If version.Build > 0 Then Return version.ToString(3)
        Return version.ToString(2)
    End Function

    <Extension()>
    Public Function Version3(version As Version) As String
        Return version.FullVersion.ToString(3)
    End Function

    <Extension()>
    Public Function Version4(version As Version) As String
        Return version.FullVersion.ToString(4)
    End Function

    <Extension()>
    Public Function FullVersion(version As Version) As Version
        Return New Version(version.Major,
                           If(version.Minor >= 0, version.Minor, 0),
                           If(version.Build >= 0, version.Build, 0),
                           If(version.Revision >= 0, version.Revision, 0))
    End Function

    <Extension()>
    Public Function IsDevelopment(version As Version) As Boolean
        Return version.Major = 0
    End Function

    <Extension()>
    Public Function IsNewerThan(lastVersion As Version, currentVersion As Version) As Boolean
        ' Returns False when either version is null.
        Return If(lastVersion Is Nothing Or currentVersion Is Nothing, False, lastVersion.IsGreaterThan(currentVersion))
    End Function

    <Extension()>
    Public Function IsGreaterThan(v1 As Version, v2 As Version) As Boolean
        ' CompareTo ranks 1.2 below 1.2.0, but both display as "1.2", so neither counts as greater
        ' than the other.
        Return v1.CompareTo(v2) > 0 AndAlso Not v1.IsEqualVersion(v2)
    End Function

    <Extension()>
    Public Function IsOlderThan(v1 As Version, v2 As Version) As Boolean
        Return v1.CompareTo(v2) < 0 AndAlso Not v1.IsEqualVersion(v2)
    End Function

    <Extension()>
    Public Function IsEqualVersion(v1 As Version, v2 As Version) As Boolean
        If v1 Is Nothing And v2 Is Nothing Then Return True
        If v1 Is Nothing Or v2 Is Nothing Then Return False
        Return v1.DisplayString = v2.DisplayString
    End Function

    <Extension()>
    Public Function IsNotEqualVersion(v1 As Version, v2 As Version) As Boolean
        Return Not v1.IsEqualVersion(v2)
    End Function

End Module
