''' <summary>
''' Lets an implementing type supply its data as one DataTable.
''' </summary>
Public Interface ICustomFunctionTable
    Function Table() As Data.DataTable
End Interface
