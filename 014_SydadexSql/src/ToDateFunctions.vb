''' <summary>
''' No at value 0, then TD, YTD, QTD and MTD.
''' </summary>
Public Enum ToDateFunctions
No
TD
YTD
QTD
MTD
End Enum
