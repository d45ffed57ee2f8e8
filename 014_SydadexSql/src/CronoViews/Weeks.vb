' Week calendar fields: IsoWeek at 0, then Monday at 5 through Sunday at 11.
Namespace CronoViews

Public Enum Weeks

		IsoWeek
		YYYYWW
		IsoWeekYear
		IsoWeekNumber
		IsoWeekNumberCode
		Monday
		Tuesday
		Wednesday
		Thursday
		Friday
		Saturday
		Sunday
	End Enum
End Namespace
