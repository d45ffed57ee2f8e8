' Describes a calendar view with one row per day as a RenreVo query, labelling each day by year,
' quarter, month, weekday and ISO week; the column name constants match the aliases in that query.
Imports Sydadex.Sql

<Name("crono$dates")>
Public Class DatesCronoView
    Inherits GenericCronoView
    Implements CalendarCronoView
    Implements StableCronoView

    Public Const ViewName As String = "crono.dates"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Const DateColumnName As String = "date"
    Public Const IsoDateColumnName As String = "iso_date"
    Public Const YyyymmddColumnName As String = "yyyymmdd"
    Public Const YearColumnName As String = "year"
    Public Const QuarterColumnName As String = "quarter"
    Public Const YearQuarterColumnName As String = "year_quarter"
    Public Const MonthNumberColumnName As String = "month_number"
    Public Const MonthNameColumnName As String = "month_name"
    Public Const MonthYearColumnName As String = "month_year"
    Public Const YyyymmColumnName As String = "yyyymm"
    Public Const YearMonthColumnName As String = "year_month"
    Public Const DayColumnName As String = "day"
    Public Const WeekDayNameColumnName As String = "week_day_name"
    Public Const WeekDayNumberColumnName As String = "week_day_number"
    Public Const DayOfYearColumnName As String = "day_of_year"
    Public Const IsoWeekNumberColumnName As String = "iso_week_number"
    Public Const IsoWeekNumberCodeColumnName As String = "iso_week_number_code"
    Public Const IsoWeekYearColumnName As String = "iso_week_year"
    Public Const IsoWeekColumnName As String = "iso_week"

    Public Sub New()
    End Sub

    Public Overrides Function RenreVo() As String
        ' Days come from adding num (0 to 100000) days to 1900-01-01, keeping only years before
        ' current_year() + 100; &lt; is the XML escape for <, so the text holds a plain
        ' comparison. Later columns reuse earlier aliases. For 2024-03-05, yyyymm is 100*2024+3 =
        ' 202403 and year_month pads 3 into '2024-M03' (for 12, right('012', 2) gives '12').
        ' day_of_year is 1 + 64 = 65.
        Return (<sql>

select
  date,
  iso_date(date) iso_date,
  yyyymmdd(date) yyyymmdd,
  year(date) year,
  concat('Q', quarter(date)) quarter,
  concat(year, '-', quarter) year_quarter,
  month(date) month_number,
  month_name(date)			month_name, 
  month_year_name(date)		month_year,
  100 * year + month_number yyyymm,
  concat(year, '-M', right(concat('0', int(month_number)), 2)) year_month,
  day(date) day,
  weekday(date) week_day_name,
  weekdaynumber(date) week_day_number,
  1+days_between(date($'{year}-01-01'),date) day_of_year,
  isoweek(date) iso_week_number,
  right(concat('0', int(iso_week_number)), 2) iso_week_number_code,
  isoweekyear(date) iso_week_year,
  concat(iso_week_year, '-W', iso_week_number_code) iso_week
select add_days(cast('1900-01-01' as date), num) date
from integers between 0 and 100000
where year(date) &lt; current_year() + 100

</sql>).Value

    End Function
End Class
