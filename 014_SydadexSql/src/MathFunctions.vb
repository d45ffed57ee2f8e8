''' <summary>Contains a set of mathematic functions.</summary>
Public Module MathFunctions
    ''' <summary>
    ''' Shared by all callers and never reset here, so the sequence carries on across queries.
    ''' </summary>
    Private _ginit As Integer = 0

    ''' <summary>Generates a deterministic sequence based upon muliplying a integer
    ''' by 3.</summary>
    <CronoFunction("Generates a sequence that multiplies a integer by 3, starting at -1.", sqlName:="ROWID")>
    Public Function Rowid() As Integer
        ' Returns the current value and then adds 3, giving 0, 3, 6, 9, ...
        Rowid = _ginit
        _ginit += 3
    End Function

End Module
