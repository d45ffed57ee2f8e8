''' <summary>
''' Anything identified by a settable string key.
''' </summary>
Public Interface IStringKey
    Property Key As String
End Interface
