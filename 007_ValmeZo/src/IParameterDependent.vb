''' <summary>
''' Exposes its parameters and receives the subset that were updated.
''' </summary>
Public Interface IParameterDependent
    ReadOnly Property Parameters As IEnumerable(Of Parameter)
    Sub OnParametersUpdated(updatedParameters As IEnumerable(Of Parameter))
End Interface
