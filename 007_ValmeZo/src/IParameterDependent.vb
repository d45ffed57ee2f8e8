Public Interface IParameterDependent
    ''' <summary>
    ''' Hook for implementers whose state depends on Parameter values.
    ''' </summary>
    Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter))
End Interface
