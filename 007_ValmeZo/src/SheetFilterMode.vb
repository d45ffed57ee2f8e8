''' <summary>
''' Global needs brackets because it is a Visual Basic keyword. It is 0, the default.
''' </summary>
Public Enum SheetFilterMode
    [Global]
    NotGlobal
    ''' <summary>
    ''' A filter on all sheets is global; one on the selected sheets is not.
    ''' </summary>
    AllSheets = [Global]
    SelectedSheets = NotGlobal
End Enum
