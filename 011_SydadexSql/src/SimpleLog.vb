''' <summary>
''' Interface whose only member, WriteLog, takes one string of text to be written to a log.
''' </summary>
Public Interface SimpleLog
	
	Sub WriteLog(ByVal text As String)

End Interface
