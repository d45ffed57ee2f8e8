' Describes a calendar view with one row per ISO week, giving its year, number, codes and the
' dates from Monday to Sunday; the constants match the query's aliases.
Imports Sydadex.Sql

<Name("crono$weeks")>
Public Class WeeksCronoView
    Inherits GenericCronoView
    Implements CalendarCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.weeks"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Const IsoWeekColumnName As String = "iso_week"
    Public Const YyyywwColumnName As String = "yyyyww"
    Public Const IsoWeekYearColumnName As String = "iso_week_year"
    Public Const IsoWeekNumberColumnName As String = "iso_week_number"
    Public Const IsoWeekNumberCodeColumnName As String = "iso_week_number_code"
    Public Const MondayColumnName As String = "monday"
    Public Const TuesdayColumnName As String = "tuesday"
    Public Const WednesdayColumnName As String = "wednesday"
    Public Const ThursdayColumnName As String = "thursday"
    Public Const FridayColumnName As String = "friday"
    Public Const SaturdayColumnName As String = "saturday"
    Public Const SundayColumnName As String = "sunday"

    Public Sub New()
    End Sub

    Public Overrides Function RenreVo() As String
        ' Each week is anchored on its Thursday, 1900-01-04 plus 7*num for num 0 to 12000. The ISO
        ' week year is the Thursday's year, and the week number is that Thursday's rank among its
        ' year's Thursdays, padded to two digits. The other days are Thursday -3 to +3, so num 0
        ' gives 1900-W01, yyyyww 1900-01 and monday 1900-01-01.
        Return (<sql>

select
	$'{IsoWeekYear}-W{IsoWeekNumberCode}' iso_week,
	$'{IsoWeekYear}-{IsoWeekNumberCode}' yyyyww,
	IsoWeekYear	iso_week_year,
	IsoWeekNumber	iso_week_number,
	IsoWeekNumberCode iso_week_number_code,
	add_days(Thursday,-3) monday,	
	add_days(Thursday,-2) tuesday,	
	add_days(Thursday,-1) wednesday,	
	Thursday	thursday,
	add_days(Thursday,1) friday,	
	add_days(Thursday,2) saturday,	
	add_days(Thursday,3) sunday	
select 
	year(Thursday) IsoWeekYear,
	rank() over (partition by IsoWeekYear order by Thursday) IsoWeekNumber,
	right(concat('0', int(IsoWeekNumber)), 2) IsoWeekNumberCode,
	add_days(cast('1900-01-04' as datetime),7*num) Thursday,
from integers between 0 and 12000

</sql>).Value

    End Function

End Class
