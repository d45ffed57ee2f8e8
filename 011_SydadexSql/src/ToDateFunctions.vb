''' <summary>
''' No is 0, the value an unset field of this type holds.
''' </summary>
Public Enum ToDateFunctions
	No
	TD 'Accumulates values from the beginning of the day.
	YTD 'Accumulates values from the beginning of the year.
	QTD 'Accumulates values from the beginning of the quarter.
	MTD 'Accumulates values from the beginning of the month.
End Enum
