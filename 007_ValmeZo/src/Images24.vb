''' <summary>
''' Members are numbered by position from 0, so names shared with Images16 have different values.
''' </summary>
Public Enum Images24
' ReSharper disable InconsistentNaming

    Clock
    Check
    Loading
    RedLoading
    Delete

' ReSharper restore InconsistentNaming
End Enum
