''' <summary>
''' Implementers return a sequence of System.Type objects from ActionTypes, for callers to
''' enumerate.
''' </summary>
Public Interface IDomainExtensions

    Function ActionTypes() As System.Collections.Generic.IEnumerable(Of System.Type)

End Interface
