''' <summary>
''' Six conditional function kinds, Iif at value 0, then SumIf through CountIf.
''' </summary>
Public Enum IffFunctions
Iif
SumIf
MaxIf
MinIf
AvgIf
CountIf
End Enum
