''' <summary>
''' Derives from ArgumentException rather than SydadexException, so SydadexException handlers do not
''' catch it.
''' </summary>
<Serializable()>
Friend Class ValidationException
    Inherits ArgumentException

    Public Sub New(mensaje$)
        MyBase.new(mensaje)
    End Sub

    Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
