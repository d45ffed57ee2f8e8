''' <summary>
''' Captures the current time and Device's private memory size at construction.
''' </summary>
Public Class MemorySnapshot
    Public ReadOnly Property [Date] As Date = Date.Now
    Public ReadOnly Property PrivateMemorySize64 As Double = Device.PrivateMemorySize64
End Class
