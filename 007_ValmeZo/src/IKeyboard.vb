''' <summary>
''' Read-only state of the Control, Shift, Alt and Esc keys.
''' </summary>
Public Interface IKeyboard

    ReadOnly Property Control As Boolean
    ReadOnly Property Shift As Boolean
    ReadOnly Property Alt As Boolean
    ReadOnly Property Esc As Boolean

End Interface
