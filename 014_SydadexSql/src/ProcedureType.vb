' Two procedure kinds; Normal is value 0 and only Main carries a Description, MAIN.
Imports System.ComponentModel

Public Enum ProcedureType
Normal
<Description("MAIN")>
Main
End Enum
