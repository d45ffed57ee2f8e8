''' <summary>
''' Declares two kinds of add-in: routines and business items.
''' </summary>
<Sql.SDL("ADDINSTUDIO")>
Public Enum AddInType
    Routine
    BusinessItem
End Enum
