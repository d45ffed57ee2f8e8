Imports System.IO

Public Class BaseClassDeserializer(Of T) : Implements IDeserializer, IFileSystemSerializer

    Public Property BaseDirectory As GenericPathString Implements IFileSystemSerializer.BaseDirectory
    Private ReadOnly Origin As Object

    Public Sub New(origin As Object)
        Me.Origin = origin
    End Sub

    ''' <summary>
    ''' Returns obj unchanged when it is already a T. Otherwise it uses the first inheritor or
    ''' implementor whose constructor takes obj's runtime type. A string can also fall back to any
    ''' inheritor built from a FileInfo, resolved against BaseDirectory. It returns Nothing when
    ''' nothing matches.
    ''' </summary>
    Private Function Create(obj As Object) As T
        If TypeOf obj Is T Then Return obj
        ' A converter of T built from the value's own type comes first (FileLocationConverter: a
        ' plain string is a file path); one built from a wider type only when no inheritor takes
        ' the value (EngineActionConverter: a statement no SDL action takes runs as a query or
        ' non-query action).
        Dim converted As Object = Nothing
        If TryConvert(obj, True, converted) Then Return converted
        For Each schema In GetType(T).InheritorsOrImplementatorsWithSdl
            schema.GetConstructorOf(obj.GetType)
            If schema.HasConstructorOf(obj.GetType) Then Return schema.CreateFrom(obj, BaseDirectory)
        Next
        If TryConvert(obj, False, converted) Then Return converted
        If TypeOf obj Is String Then
            For Each schema In GetType(T).InheritorsOrImplementatorsWithSdl
                If schema.HasConstructor(Of FileInfo)() Then
                    Dim f = obj.ToString.ToFileInfo(BaseDirectory)
                    Return schema.CreateFrom(f, BaseDirectory)
                End If
            Next
        ElseIf GetType(T) Is GetType(IDataSource) AndAlso TypeOf obj Is GenericObjectValue Then
            Dim ossv = DirectCast(obj, GenericObjectValue)
            Return ossv.Value
        End If
        Return Nothing
    End Function

    ' The converter classes of T, with the type list they were read from (read again when assemblies load).
    Private Shared Converters As Tuple(Of IEnumerable(Of Type), List(Of Type))

    Private Shared Function ConverterTypes() As List(Of Type)
        Dim types = CurrentDomain.AllTypes
        Dim known = Converters
        If known Is Nothing OrElse known.Item1 IsNot types Then
            known = Tuple.Create(types, types.Where(Function(c) c.IsClass AndAlso Not c.IsAbstract AndAlso GetType(ITypeConverter(Of T)).IsAssignableFrom(c)).ToList)
            Converters = known
        End If
        Return known.Item2
    End Function

    ''' <summary>The value through the first ITypeConverter(Of T) class whose constructor takes it.</summary>
    Private Function TryConvert(obj As Object, ownType As Boolean, ByRef converted As Object) As Boolean
        For Each converterType In ConverterTypes()
            Dim constructor = If(ownType,
                converterType.GetConstructors.FirstOrDefault(Function(c) c.GetParameters.Length = 1 AndAlso c.GetParameters(0).ParameterType Is obj.GetType),
                converterType.GetConstructor(obj.GetType))
            If constructor Is Nothing Then Continue For
            Dim converter = constructor.InvokeConstructor(obj)
            If TypeOf converter Is IFileSystemSerializer Then CType(converter, IFileSystemSerializer).BaseDirectory = BaseDirectory
            converted = CType(converter, ITypeConverter(Of T)).Convert
            Return True
        Next
        Return False
    End Function

    Public Function Deserialize() As Object Implements IDeserializer.Deserialize
        Dim OutTry = Origin
        Dim OutItem = Create(OutTry)
        'parche para que funcione con escalar subqueries
        If OutItem Is Nothing AndAlso TypeOf Origin Is IExpression Then
            OutTry = DirectCast(Origin, IExpression).Evaluate(BaseDirectory)
            OutItem = Create(OutTry)
        End If
        If OutItem IsNot Nothing Then Return OutItem
        ' A DBNull result, including one produced by evaluation, deserializes to Nothing instead
        ' of raising the error below.
        If OutTry Is DBNull.Value Then Return Nothing

        ' The message names the type of OutTry, which is the evaluated value when the expression
        ' retry ran.
        Throw New CronoException($"No existe ninguna clase que implemente {GetType(T).ToString} con un constructor de {OutTry.GetType.ToString}")
    End Function


End Class
