select
	$'{IsoWeekYear}-W{IsoWeekNumberCode}' IsoWeek,
	$'{IsoWeekYear}-{IsoWeekNumberCode}' YYYYWW,
	IsoWeekYear,
	IsoWeekNumber,
	IsoWeekNumberCode,
	add_days(Thursday,-3) Monday,
	add_days(Thursday,-2) Tuesday,
	add_days(Thursday,-1) Wednesday,
	Thursday,
	add_days(Thursday,1) Friday,
	add_days(Thursday,2) Saturday,
	add_days(Thursday,3) Sunday
select
	year(Thursday) IsoWeekYear,
	rank() over (partition by IsoWeekYear order by Thursday) IsoWeekNumber,
	right(concat('0', int(IsoWeekNumber)), 2) IsoWeekNumberCode,
	add_days(cast('1900-01-04' as datetime),7*num) Thursday,
from integers between 0 and 12000
