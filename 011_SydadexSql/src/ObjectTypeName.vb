''' <summary>
''' Names an object type and maps its Name to a .NET Type through DeserializationType. Create builds
''' an instance by calling that type's Create with Nothing, timed through LogTime under a label
''' containing the type name. Code simply defers to the base class.
''' </summary>
Friend Class ObjectTypeName
    Inherits SimpleName
    Public Sub New(words As String)
        MyBase.New(words)
    End Sub

    Friend ReadOnly Property DeserializationType As Type
        Get
            Return Me.Name.DeserializationType
        End Get
    End Property
    Friend Overrides Function Code(config As Config) As SqlString

        Return MyBase.Code(config)
    End Function

    Public Function Create(config As Config) As Object
        Return LogTime.Log(Of Object)($"InvokeConstructor ({DeserializationType.ToString})", Function()
                                                                                                 Return DeserializationType.Create(Nothing)
                                                                                             End Function)
    End Function
End Class
