''' <summary>
''' Handler signature that receives a new LogMessage and returns nothing.
''' </summary>
Public Delegate Sub NewLogMessageHandler(logMessage As LogMessage)
