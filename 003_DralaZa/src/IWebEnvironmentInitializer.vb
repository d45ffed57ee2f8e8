''' <summary>
''' Obsolete contract for one setup step performed on a WebEnvironment.
''' </summary>
<Obsolete>
Public Interface IWebEnvironmentInitializer
    Sub Initialize(env As WebEnvironment)
End Interface
