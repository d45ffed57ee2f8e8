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
where year(date) < current_year() + 100
