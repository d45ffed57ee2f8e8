''' <summary>
''' Contract for objects with extra named properties: AdditionalProperties lists the names, and
''' Setter and Getter write and read each value by name.
''' </summary>
Public Interface WithAdditionalProperties

       Function AdditionalProperties() As IEnumerable(Of String)
       Sub Setter(ByVal name As String, ByVal value As Object)
       Function Getter(ByVal name As String) As Object

End Interface
