''' <summary>
''' Anything that can produce a string hash of itself.
''' </summary>
Public Interface ISeed

    Function Hash() As String

End Interface
