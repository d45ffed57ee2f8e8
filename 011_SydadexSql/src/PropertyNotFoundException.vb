''' <summary>
''' Unknown-property parser error. One form names only the property; the other also names the type
''' that lacks it. Both record the line.
''' </summary>
Friend Class PropertyNotFoundException
    Inherits ProcessParserException
    Public Sub New(propertyName As String, line As Line)
        MyBase.New($"Propiedad o clase no reconocida: [{propertyName}]", line)
    End Sub

    Public Sub New(propertyName As String, type As Type, line As Line)
        MyBase.New($"El tipo [{type.ToString}] no tiene la propiedad [{propertyName}]", line)
    End Sub
End Class
