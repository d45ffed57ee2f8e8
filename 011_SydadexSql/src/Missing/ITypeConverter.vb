''' <summary>
''' A class that turns a value into a T: built from the value (its constructor takes it), BaseDirectory
''' set when it is an IFileSystemSerializer, then Convert read. BaseClassDeserializer(Of T) uses the
''' converters of T (ValmeZo's EngineActionConverter, FileLocationConverter) when it reads a T.
''' </summary>
Public Interface ITypeConverter(Of T)
    ReadOnly Property Convert As T
End Interface
