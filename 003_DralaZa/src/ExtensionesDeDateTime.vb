' Turns a date into a Version and picks the next version above the last one.
Imports ValmeZo

Public Module ExtensionesDeDateTime
	<System.Runtime.CompilerServices.Extension>
	Public Function Version(d As DateTime) As Version
		Dim lastThursday = d.Thursday.AddDays(-3)
		Dim minutes = d.Subtract(lastThursday).TotalMinutes
		' Major is the ISO week-year minus 2000 (2025 gives 25), minor is the ISO week, and build
		' is the minutes elapsed since three days before d.Thursday.
		Return New Version(d.IsoWeekYear - 2000, d.IsoWeek(), CInt(minutes))
	End Function

	<System.Runtime.CompilerServices.Extension>
	Friend Function NextVersion(currentDate As Date, lastVersion As Version) As Version
		Dim currentVersion = currentDate.Version
		If lastVersion Is Nothing Then Return currentVersion
		Dim build = currentVersion.Build
		Dim sameVersions = {0, build.RoundMultiple(1000), build.RoundMultiple(100), build.RoundMultiple(10), build}.Select(Function(b) New Version(currentVersion.Major, currentVersion.Minor, b)).ToList
		' Candidates run from 0 up to the full build. First throws if none of them exceeds
		' lastVersion.
		Return sameVersions.Where(Function(v) v.IsGreaterThan(lastVersion)).First
	End Function

End Module
