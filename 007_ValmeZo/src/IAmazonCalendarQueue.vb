''' <summary>
''' Queue contract that CalendarQueue forwards objects and text to.
''' </summary>
Public Interface IAmazonCalendarQueue
    Sub TryEnqueue(obj As Object)
    Sub TryJsonEnqueue(obj As Object)
    Sub JsonEnqueue(obj As Object)
    Sub EnsureEnqueue(txt As String)
End Interface
