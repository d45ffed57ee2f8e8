Imports System.Net.Mail
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Module ExtensionesDeType

    ''' <summary>
    ''' Indica si el parámetro es cualquier tipo de número, entero o real.
    ''' </summary>
    <Extension()>
    Public Function IsNumericType(tipo As Type) As Boolean
        If tipo Is Nothing Then Return False
        ' Enum types report the TypeCode of their underlying integer here, so an enum counts as
        ' numeric; checks that treat enums differently must test IsEnum first.
        Select Case Type.GetTypeCode(tipo)
            Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return True
            Case TypeCode.Object
                If tipo.IsGenericType Then
                    If tipo.GetGenericTypeDefinition() = GetType(Nullable(Of )) Then
                        Return IsNumericType(Nullable.GetUnderlyingType(tipo))
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function

    <Extension()>
    Public Function IsType(Of T)(tipo As Type) As Boolean
        ' Exact type match; subclasses and Nullable(Of T) do not count.
        Return tipo Is GetType(T)
    End Function

    ''' <summary>
    ''' Indica si el parámetro es un booleano.
    ''' </summary>
    <Extension()>
    Public Function IsBooleanType(tipo As Type) As Boolean
        Return tipo Is GetType(Boolean)
    End Function

    ''' <summary>
    ''' Indica si el parámetro es un número o un booleano.
    ''' </summary>
    <Extension()>
    Public Function IsNumericOrBooleanType(tipo As Type) As Boolean
        Return IsNumericType(tipo) Or IsBooleanType(tipo)
    End Function

    ''' <summary>
    ''' Permite saber si el tipo de datos debe ser visualizado o no, porque son los tipos de datos que no se muestran por defecto, porque NO se pueden primariamente.
    ''' </summary>
    <Extension()>
    Public Function IsImageBinaryOrText(tipo As Sydadex.Sql.DataType) As Boolean
        Return False
    End Function

    <Extension()>
    Public Function IsColumnizable(netType As Type) As Boolean
        If netType.IsNullableType Then Return IsColumnizable(NotNullableDataColumnType(netType))
        If IsSqlConvertible(netType) Then Return True
        Return ColumnizableType(netType) IsNot Nothing
    End Function

    <Extension()>
    Public Function IsSqlConvertible(netType As Type) As Boolean
        ' Only NotImplementedException, raised for unsupported types, becomes False; any other
        ' exception propagates.
        Try
            Return SqlServerType(netType) IsNot Nothing
        Catch ex As NotImplementedException
            Return False
        End Try
    End Function

    <Extension()>
    Public Function SqlServerType(netType As Type) As String
        If netType Is Nothing Then Return Nothing
        ' The name of the SqlDbType member in lower case, e.g. Integer? gives "int", Date gives
        ' "datetime2" and an enum or Uri gives "nvarchar".
        Return SqlDbType(netType).ToString.ToLower
    End Function

    <Extension, Obsolete("Todo lo que hacemos con esto lo podemos hacer de otra forma")>
    Private Function SqlDbType(netType As Type) As SqlDbType
        Dim DEFAULT_SQL_TYPE = SqlDbType.NVarChar
        ' Nullable is removed and enums and Uri become String before matching, so Integer? and
        ' Integer map alike.
        Select Case NotNullableDataColumnType(netType)
            Case GetType(DBNull) : Return DEFAULT_SQL_TYPE
            Case GetType(String) : Return SqlDbType.NVarChar
            Case GetType(Char()) : Return SqlDbType.NVarChar
            Case GetType(Integer) : Return SqlDbType.Int
            Case GetType(Int32) : Return SqlDbType.Int
            Case GetType(UInt32) : Return SqlDbType.Int
            Case GetType(UInt16) : Return SqlDbType.Int
            Case GetType(Short) : Return SqlDbType.SmallInt
            Case GetType(ULong) : Return SqlDbType.Float ' SqlDbType.BigInt would be better But there Is no unsigned big int.
            Case GetType(Long) : Return SqlDbType.BigInt
            Case GetType(Byte()) : Return SqlDbType.VarBinary
            Case GetType(Date) : Return SqlDbType.DateTime2 ' Represents date And time the equivalent SQL type that supports fractions of a second. DataType.DateTime Is just to precise too keep rounding errors from occurring.
            Case GetType(DateTimeOffset) : Return SqlDbType.DateTimeOffset
            Case GetType(Decimal) : Return SqlDbType.Decimal
            Case GetType(Double) : Return SqlDbType.Float ' SQL float 8 = .net double; 4 (7 digits) = Single.
            Case GetType(SByte) : Return SqlDbType.SmallInt
            Case GetType(Byte) : Return SqlDbType.TinyInt
            Case GetType(TimeSpan) : Return SqlDbType.Time
            Case GetType(Boolean) : Return SqlDbType.Bit
            Case GetType(Object)
                Return DEFAULT_SQL_TYPE
            Case Else
                If NotNullableType(netType).IsEnum Then
                    Return SqlDbType.NVarChar
                Else
                    Throw New NotImplementedException(String.Format(Language.Literals.UnsupportedDataTypeColonParameter, netType?.ToString()))
                End If
        End Select
    End Function

    ''' <summary>
    ''' Valida que el tipo pasado es numérico y que no tiene decimales.
    ''' </summary>
    <Extension()>
    Public Function IsNumericWithoutDecimalsType(tipo As Type) As Boolean
        If tipo Is Nothing Then Return False
        Select Case Type.GetTypeCode(tipo)
            Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                Return True
            Case TypeCode.Object
                If tipo.IsGenericType Then
                    If tipo.GetGenericTypeDefinition() = GetType(Nullable(Of )) Then
                        Return IsNumericWithoutDecimalsType(Nullable.GetUnderlyingType(tipo))
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function

    <Extension>
    Public Function ColumnizableType(type As Type) As Type
        If type.IsNullableType Then Return ColumnizableType(type.NullableUnderlyingType)
        If type.IsEnum OrElse type Is GetType(Uri) Then Return GetType(String)
        Return Nothing
    End Function

    <Extension>
    Public Function NotNullableDataColumnType(type As Type) As Type
        ' Nullable is removed first, so a nullable enum also ends up as String.
        type = type.NotNullableType
        If type Is GetType(Uri) Then Return GetType(String)
        If type.IsEnum Then Return GetType(String)
        Return type
    End Function

    <Extension>
    Public Function DefaultStringFormat(type As Type) As String
        If type IsNot Nothing Then
            ' The integer check must come first because integers also pass IsNumericType: 1234
            ' shows as "1,234" with N0, 1234.5 as "1,234.50" with N2.
            If IsNumericWithoutDecimalsType(type) Then
                Return "N0"
            ElseIf IsNumericType(type) Then
                Return "N2"
            ElseIf type Is GetType(Date) Then
                Return "d"
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Retorna las propiedades editables y guardables de los objetos de tipo y subtipos de DralaZa, EXCEPTO las relaciones porque esas se gestionan de forma aparte.
    ''' </summary>
    <Extension()>
    Public Function SydadexProperties(t As Type) As IEnumerable(Of PropertyInfo)
        ' Only properties with a public setter are returned; a type without a serialization type
        ' yields an empty sequence.
        Return (t.SerializationType?.GetAllProperties()).EmptyIfNull.Where(Function(p) p.GetSetMethod() IsNot Nothing AndAlso p.MaybeSerializable())
    End Function

    ''' <summary>
    ''' Retorna todas las clases creadoras en todas las librerías cargadas.
    ''' </summary>
    ''' <remarks>Se pregunta si al darle una relación con este Type se debe setear con un SDL nuevo, a raíz de esta pregunta se hace todo esto de obtener de qué clases se puede crear un elemento.</remarks>
    <Extension()>
    Public Function CreatorClasses(tipo As Type) As IEnumerable(Of Type)
        If tipo Is Nothing Then Return {}
        ' A class with its own SDL, or String, is its own only creator; otherwise all loaded
        ' classes are scanned.
        If tipo.HasSdl And tipo.IsClass Then Return {tipo}
        If tipo Is GetType(String) Then Return {tipo}
        ' ToList runs the scan of every loaded class once instead of each time the result is
        ' enumerated.
        Return CurrentDomain.AllClasses.Where(Function(t) Not t.IsAbstract AndAlso Not t.IsAnonymousType AndAlso t.IsCronoSerializable AndAlso t.InheritsOrImplements(tipo)).ToList()
    End Function

    <Extension>
    Public Function DisplayNameForObject(t As Type, obj As Object) As String
        ' Checks run in this order: null object or collection type gives empty text, then data
        ' source, Boolean, SDL name, and last ToString.
        Return If(obj Is Nothing OrElse t.IsGenericEnumerableType, String.Empty,
            If(TypeOf (obj) Is IDataSource, "DATA SOURCE",
            If(TypeOf obj Is Boolean, CBool(obj).SydadexSerialize,
            If(t.HasSdl, t.SdlName,
            obj?.ToString))))
    End Function

    <Extension>
    Public Function InvokeConstructor(t As Type, parameters As Object()) As Object
        ' An empty argument list calls the public parameterless constructor directly; otherwise
        ' the first public constructor whose arity and argument types fit is invoked, and Nothing
        ' is returned when none fits.
        If parameters.Count = Nothing Then Return t.GetConstructor({}).Invoke({})
        For Each constructor As ConstructorInfo In t.GetConstructors
            Dim params = constructor.GetParameters
            Dim ok = True
            If params.Count = parameters.Count Then
                For i = Nothing To params.Count - 1
                    ' For a null argument GetType yields Nothing and IsAssignableFrom(Nothing) is
                    ' False, so null arguments need the separate v2 test.
                    Dim v1 = params(i).ParameterType.IsAssignableFrom(parameters(i)?.GetType)
                    Dim v2 = (parameters(i) Is Nothing)
                    Dim v3 = params(i).ParameterType.IsValueType
                    If Not v1 AndAlso Not v2 AndAlso Not v3 Then
                        ok = False
                        Exit For
                    End If
                Next
            Else
                ok = False
            End If
            If ok Then Return constructor.Invoke(parameters)
        Next
        Return Nothing
    End Function

    <Extension>
    Public Function SDLOrName(t As Type) As String
        Return If(t.SdlName.IsNullOrEmpty, t.Name, t.SdlName)
    End Function

    ''' <summary>
    ''' Se utiliza para los parámetros de los informes o las consultas personalizadas.
    ''' </summary>
    <Extension>
    Public Function ToParameterDataType(type As Type) As ParametersDataType
        ' IsNumericType also accepts nullable numbers, while only exact Date and Boolean are
        ' matched, so Date? becomes String.
        If type.IsNumericType Then
            Return ParametersDataType.Numeric
        ElseIf type Is GetType(Date) Then
            Return ParametersDataType.Date
        ElseIf type Is GetType(Boolean) Then
            Return ParametersDataType.Boolean
        Else
            Return ParametersDataType.String
        End If
    End Function

    ''' <summary>
    ''' Devuelve los métodos de una clase con un atributo de un tipo determinado.
    ''' </summary>
    <Extension()>
    Public Function GetMethodsWithAttribute(Of T As Attribute)(tipo As Type) As IEnumerable(Of MethodInfo)
        ' Type.GetMethods() returns public methods only, both instance and Shared.
        Return tipo.GetMethods.Where(Function(m) m.HasAttribute(Of T))
    End Function

    <Extension()>
    Public Function GetMethodsWithDescription(tipo As Type, desc As String) As MethodInfo
        ' Two methods with the same description make SingleOrDefault throw.
        Return GetMethodsWithAttribute(Of DescriptionAttribute)(tipo).Where(Function(method) method.DescriptionAttribute = desc).SingleOrDefault
    End Function

    ''' <summary>
    ''' Devuelve el método de una clase con un atributo de un tipo determinado.
    ''' Si hubiese más de uno lanzaría una excepción.
    ''' </summary>
    <Extension()>
    Public Function GetMethodWithAttribute(Of T As Attribute)(tipo As Type) As MethodInfo
        Dim methods = GetMethodsWithAttribute(Of T)(tipo).ToList
        ' Zero methods return Nothing; more than one throws instead of choosing one.
        If methods.Count > 1 Then
            'Lanzamos una excepción porque no debería haber más de una.
            'Y si en un futuro tenemos esa necesidad deberemos modificar el código.
            'Podríamos en un futuro tener varios métodos de inicialización, 
            'pero ahora mismo no parece que sea algo que se deba hacer.
            Throw New NotImplementedException(String.Format(Language.Literals.MultipleMethodsWithSameAttributeExceptionMessage, GetType(T).ToString))
        Else
            Return methods.SingleOrDefault
        End If
    End Function

    <Extension()>
    Public Function InitializationMethod(tipo As Type) As MethodInfo
        Dim method = GetMethodWithAttribute(Of InitializeAttribute)(tipo)
        If method IsNot Nothing Then
            ' A missing method returns Nothing; a method that exists but is not Shared throws.
            If Not method.IsStatic Then Throw New NotImplementedException(String.Format(Language.Literals.InitializationMethodNotStaticExceptionMessage, method.Name, tipo.ToString))
        End If
        Return method
    End Function

    ''' <summary>
    ''' Devuelve las propiedades de una clase con un atributo de un tipo determinado.
    ''' </summary>
    <Extension()>
    Public Function GetPropertiesWithAttribute(Of T As Attribute)(tipo As Type) As IEnumerable(Of PropertyInfo)
        ' Type.GetProperties() returns public properties only.
        Return tipo.GetProperties.Where(Function(p) p.HasAttribute(Of T))
    End Function

    ''' <summary>
    ''' Devuelve la propiedad de una clase con un atributo de un tipo determinado.
    ''' Si hubiese más de uno lanzaría una excepción.
    ''' </summary>
    <Extension()>
    Public Function GetPropertyWithAttribute(Of T As Attribute)(tipo As Type) As PropertyInfo
        ' More than one property with the attribute makes SingleOrDefault throw.
        Return tipo.GetPropertiesWithAttribute(Of T).SingleOrDefault
    End Function

    ''' <summary>
    ''' Verifica si existe una propiedad estática con el nombre pasado.
    ''' </summary>
    <Extension()>
    Public Function ExistsStaticProperty(t As Type, name As String) As Boolean
        Dim prop = t.GetPropertyByName(name)
        Return prop IsNot Nothing AndAlso prop.IsStatic()
    End Function

    ''' <summary>
    ''' Este método devuelve el valor de la propiedad estática indicada. Lanza una excepción si no existe ésta.
    ''' Se puede utilizar, por ejemplo, para obtener el Server de la clase o el Database.
    ''' </summary>
    <Extension()>
    Public Function GetValueStaticProperty(Of T)(type As Type, name As String) As T
        Dim prop = type.GetPropertyByName(name)
        NotExpectedException.Assert(prop.IsStatic, "Problema imprevisto.")
        ' GetValue(Nothing) reads the Shared value, since there is no instance.
        Return prop.GetValue(Nothing)
    End Function

    <Extension()>
    Public Function ConcreteTypeWithMark(tipo As Type, mark As Object) As Type
        ' Types without the mark attribute count as no match; two concrete types with the same
        ' mark make SingleOrDefault throw.
        Return tipo.ConcreteTypes.Select(Function(candidate) New With {candidate, .att = candidate.GetAttribute(Of MarkAttributeAttribute)}).Where(Function(a) (If(a.att?.Mark.Equals(mark), False))).Select(Function(a) a.candidate).SingleOrDefault()
    End Function

    <Extension()>
    Public Function GetMethodWithMark(tipo As Type, mark As Object) As MethodInfo
        Dim methods = GetMethodsWithAttribute(Of MarkAttributeAttribute)(tipo)
        ' The attribute is never Nothing here because only methods carrying it were selected; two
        ' matches make SingleOrDefault throw.
        Return methods.Select(Function(method) New With {method, .att = method.GetAttribute(Of MarkAttributeAttribute)}).Where(Function(a) a.att.Mark = mark).Select(Function(a) a.method).SingleOrDefault
    End Function

    <Extension()>
    Public Function GetPropertiesWithMark(tipo As Type, mark As Object) As IEnumerable(Of PropertyInfo)
        Dim properties = GetPropertiesWithAttribute(Of MarkAttributeAttribute)(tipo)
        Return properties.Select(Function(prop) New With {prop, .att = prop.GetAttribute(Of MarkAttributeAttribute)}).Where(Function(a) a.att.Mark = mark).Select(Function(a) a.prop)
    End Function

    ''' <summary>
    ''' Devuelve las implementaciones de interfaces genéricas de una clase de datos.
    ''' </summary>
    <Extension>
    Public Function GetGenericInterfaceImplementations(tipo As Type, genericInterfaceType As Type) As IEnumerable(Of Type)
        ' The key includes the interface's full name, so each generic definition gets its own
        ' result for the same type.
        Return tipo.GetOnce(Function()
                                Dim interfaces As New List(Of Type)
                                For Each interfaceType In tipo.GetInterfaces
                                    ' genericInterfaceType must be the open definition, such as
                                    ' IEnumerable(Of ); a closed type never equals a definition
                                    ' here.
                                    If interfaceType.IsGenericType AndAlso interfaceType.GetGenericTypeDefinition Is genericInterfaceType Then
                                        interfaces.Add(interfaceType)
                                    End If
                                Next
                                Return interfaces
                            End Function, $"{NameOf(GetGenericInterfaceImplementations)}({genericInterfaceType.FullName})")
    End Function

    ''' <summary>
    ''' Devuelve las clases concretas definidas en el assembly del tipo pasado.
    ''' </summary>
    <Extension()>
    Public Function AssemblyConcreteTypes(classType As Type) As IEnumerable(Of Type)
        Return classType.AssemblyConcreteTypes(classType.Assembly)
    End Function

    ''' <summary>
    ''' Devuelve las clases concretas del assembly indicado que derivan del tipo pasado o, si es una definición genérica, que la tienen como definición.
    ''' </summary>
    <Extension()>
    Public Function AssemblyConcreteTypes(classType As Type, ass As Assembly) As IEnumerable(Of Type)
        Dim types = (ass?.AllTypes.Where(Function(t) t.IsConcreteType)).EmptyIfNull
        If classType.IsGenericTypeDefinition Then
            ' Compares the first generic definition found up the base chain, so a class inheriting
            ' YamlSerializer(Of Foo) matches YamlSerializer(Of ).
            Return types.Where(Function(t) GenericTypeDefinition(t) Is classType)
        Else
            Return types.Where(Function(t) t.InheritsOrImplements(classType))
        End If
    End Function

    ''' <summary>
    ''' Temporalmente iMs a buscar las clases YamlSerializer aquí, pero calculamos demasiado el Assembly.
    ''' </summary>
    Private Function YamlSerializerTypes() As IEnumerable(Of Type)
        Dim a1 = GetType(YamlSerializer(Of )).Assembly
        ' SystemMail may be Nothing; AssemblyConcreteTypes turns a null assembly into an empty
        ' sequence.
        Dim a2 = Statics.SystemMail?.Assembly
        Return {a1, a2}.SelectMany(Function(a) GetType(YamlSerializer(Of )).AssemblyConcreteTypes(a))
    End Function

    Private _YamlSerializers As IEnumerable(Of Type)

    ''' <summary>
    ''' Devuelve la clase para serializar del tipo indicado.
    ''' </summary>
    <Extension>
    Public Function YamlSerializer(classType As Type) As Type
        If classType Is Nothing Then Return GetType(NullYamlSerializer)
        ' This type gets Nothing, which differs from the NullYamlSerializer returned for a null
        ' type.
        If classType Is GetType(List(Of MailAddress)) Then Return Nothing
        If classType.IsNumericType Then Return GetType(JsonYamlSerializer)
        If classType.IsEnumerableType AndAlso classType.GenericArgumentType.IsNumericType Then Return GetType(JsonYamlSerializer)
        ' The serializer list is built on the first call that gets this far and is reused
        ' afterwards.
        _YamlSerializers = _YamlSerializers.SetIfNull(Function() YamlSerializerTypes.ToList)
        If classType.IsEnumerableType Then
            Dim a = classType.GenericArgumentType
            ' Collections are reduced to IEnumerable(Of element), so List(Of Foo) finds the
            ' serializer written for IEnumerable(Of Foo).
            classType = GetType(IEnumerable(Of )).MakeSpecificType(classType.GenericArgumentType)
        End If
        ' A serializer matches when its generic argument (Foo for a YamlSerializer(Of Foo)
        ' subclass) is classType or one of its bases or interfaces; two matches make
        ' SingleOrDefault throw, and no match gives NullYamlSerializer.
        Return _YamlSerializers.Where(Function(serializer) BaseTypesAndInterfaces(classType).Contains(GenericArgumentType(serializer.GenericType))).SingleOrDefault.IfIsNull(GetType(NullYamlSerializer))
    End Function

    ''' <summary>
    ''' Devuelve el primer tipo genérico encontrado. Si fuese una clase genérica devuelve nuevamente el genérico definido en la clase.
    ''' </summary>
    <Extension>
    Public Function GenericType(classType As Type) As Type
        If classType Is Nothing Then Return Nothing
        If classType.IsGenericType Then Return classType
        ' Walks up the base types; when none is generic the walk ends at Object and returns
        ' Nothing.
        Return classType.BaseType.GenericType
    End Function

    ''' <summary>
    ''' Devuelve la definición genérica del primer tipo genérico encontrado.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function GenericTypeDefinition(classType As Type) As Type
        If classType Is Nothing Then Return Nothing
        If classType.IsGenericTypeDefinition Then Return classType
        If classType.IsGenericType Then Return classType.GetGenericTypeDefinition
        Return GenericTypeDefinition(classType.BaseType)
    End Function

    <Extension()>
    Public Function InvokeExtensionMethod(Of T)(tipo As Type, methodName As String, params As Object(), Optional genericType As Type = Nothing) As T
        ' The lookup passed to GetOnce is keyed by method name only, so overloads with the same
        ' name are not told apart; Type.GetMethod(name) throws AmbiguousMatchException when the
        ' name is overloaded.
        Dim method As MethodInfo = tipo.GetOnce(Function() tipo.GetMethod(methodName), $"{NameOf(InvokeExtensionMethod)}({methodName})")
        If genericType IsNot Nothing Then method = method.MakeGenericMethod(genericType)
        ' The target is Nothing because extension methods are static; the extended instance must
        ' be the first element of params.
        Return method.Invoke(Nothing, params)
    End Function

    <Extension()>
    Public Function GetMethod(Of T)(methodType As Type, params As IEnumerable(Of Type)) As MethodInfo
        Return GetMethod(methodType, GetType(T), params, False)
    End Function

    <Extension()>
    Public Function GetStaticMethod(Of T)(methodType As Type, params As IEnumerable(Of Type)) As MethodInfo
        Return GetMethod(methodType, GetType(T), params, True)
    End Function

    <Extension()>
    Private Function GetMethod(methodType As Type, returnType As Type, params As IEnumerable(Of Type), staticFunction As Boolean) As MethodInfo
        For Each method As MethodInfo In methodType.GetMethods
            ' A Sub reports System.Void as its return type, which is how GetVoidMethod finds it.
            If method.ReturnType Is returnType AndAlso method.IsStatic = staticFunction Then
                Dim param = method.GetParameters
                ' Parameter types must match exactly and in order, with no assignability; the
                ' first method found wins.
                If param.Select(Function(prop) prop.ParameterType).ToList.SequenceEqual(params) Then
                    Return method
                End If
            End If
        Next
        Return Nothing
    End Function

    <Extension>
    Public Function GetVoidMethod(methodType As Type, params As IEnumerable(Of Type)) As MethodInfo
        Return GetMethod(methodType, GetType(Void), params, False)
    End Function

    <Extension>
    Public Function GetVoidMethod(methodType As Type, singleParam As Type) As MethodInfo
        Return methodType.GetVoidMethod({singleParam})
    End Function

    ''' <summary>
    ''' Devuelve la versión del assembly donde se define un tipo de datos.
    ''' </summary>
    <Extension>
    Public Function AssemblyVersion(t As Type) As Version
        Return t.Assembly.Version
    End Function

    ''' <summary>
    ''' Devuelve una cadena con el valor del serializador de un tipo y un valor dados.
    ''' Se utilizan para las consultas parametrizadas interpretativas.
    ''' Es un traductor de datos para parametrizar las queries, desparametrizarlas y aislar los elementos parametrizables.
    ''' Este requiere la previa evaluación de las consultas aislando los elementos que podrían ser parametrizables, aislándolos en una clase denominada ParametrizedBox. 
    ''' </summary>
    <Extension>
    Public Function ConvertToString(t As Type, value As Object) As String
        If value Is Nothing Then Return Nothing
        ' The runtime type must be exactly t; values of derived types are rejected.
        If value.GetType IsNot t Then Throw New NotExpectedException
        If TypeOf value Is String Then Return value
        Return value.SydadexSerialize()
    End Function

    ''' <summary>
    ''' Devuelve el objeto deserializado a partir del texto aislado.
    ''' </summary>
    <Extension>
    Public Function ConvertFromString(t As Type, value As String) As Object
        If value Is Nothing Then Return Nothing
        If t Is GetType(String) Then Return value
        Return t.CreateFrom(value.SydadexDeserialize, Nothing)
    End Function

    ''' <summary>
    ''' Devuelve las propiedades que deben ser serializadas para dar serialización YAML.
    ''' </summary>
    <Extension>
    Public Function GetYamlSerializableProperties(t As Type) As IEnumerable(Of PropertyInfo)
        Return t.GetSerializableProperties.Where(Function(p) p.IsYamlSerializable)
    End Function

    <Extension>
    Public Function IsYamlSerializable(prop As PropertyInfo) As Boolean
        Return prop IsNot Nothing AndAlso
            Not prop.HasAttribute(Of JsonIgnoreAttribute) AndAlso
            Not prop.HasAttribute(Of NoSerialize) AndAlso
            prop.DeclaringType.GetSerializableProperties.Contains(prop)
    End Function

    ''' <summary>
    ''' Retorna el primer tipo de la cadena que tenga definido el atributo indicado.
    ''' </summary>
    Public Function BaseTypeWithAttribute(Of T As Attribute)(subtype As Type) As Type
        ' Types are searched from subtype upwards, each class followed by its own interfaces, and
        ' only a type that declares the attribute itself counts.
        Return BaseTypesAndInterfaces(subtype).Where(Function(t1) t1.GetNotInheritedAttribute(Of T) IsNot Nothing).FirstOrDefault
    End Function

    ''' <summary>
    ''' Devuelve el DataTable con la estructura de la clase pasada, además, si en el DataSet pasado existiese otra tabla con el mismo nombre esta se cargaría en el DataTable por si acaso existiesen datos.
    ''' No es necesaria una estructura idéntica, puesto que se utiliza para añadir nuevos datos, solamente es necesaria una importación de las propiedades del objeto en la tabla.
    ''' </summary>
    <Extension()>
    Public Function ToDataTable(classType As Type, ds As DataSet) As DataTable
        Dim dt = ToDataTable(classType)
        If ds IsNot Nothing Then ds.ImportDataTable(dt)
        Return dt
    End Function

    ''' <summary>
    ''' Devuelve el DataTable con la estructura de la clase pasada.
    ''' </summary>
    ''' <param name="columns">Este atributo se utiliza para los casos en los que se crean clases "proxie" que contienen todas las columnas posibles o algunas manjando propiedades que no se utilizan, para utilizarla cuando queramos tener refinar las propiedades que se incluyen salvo que se le pasase a esta función dichas columnas, para que así se puedan expresar sin caracteres añadidos.</param>
    <Extension()>
    Public Function ToDataTable(classType As Type, Optional columns As IEnumerable(Of String) = Nothing) As DataTable
        ' Columns come from the nearest type in the chain that declares TableNameAttribute itself,
        ' so subclasses share their base's table shape and name.
        Dim baseClassType = BaseTypeWithAttribute(Of TableNameAttribute)(classType).IfIsNull(classType)
        Dim properties = baseClassType.ColumnizableProperties.ToList
        If columns IsNot Nothing Then
            ' The result follows the order of columns; names with no equivalent property are
            ' dropped and repeats collapse to one column.
            properties = columns.Select(Function(col) New With {col, .prop = properties.FirstOrDefault(Function(p) p.Name.EsEquivalente(col))}).Select(Function(a) a.prop).SkipNulls.Distinct.ToList
        End If
        Dim table As New DataTable
        For Each prop As PropertyInfo In properties
            AddColumn(table, prop)
        Next
        'Esto es para incluso las relaciones de la tabla que no tienen SDL propio y que se referencian en esta:
        Dim primaryKey = properties.Where(Function(prop) prop.HasAttribute(Of PrimaryKeyAttribute)).ToList.NullIfEmpty
        ' A table with no PrimaryKeyAttribute property gets no key, because NullIfEmpty turns the
        ' empty list into Nothing.
        table.PrimaryKey = If(primaryKey Is Nothing, Nothing,
            (From prop In primaryKey Select table.GetColumnByName(prop.Name)).ToArray)
        Dim ti = TableIdentifier(baseClassType)
        If ti IsNot Nothing Then table.RenameTable(ti)
        Return table
    End Function

    <Extension>
    Public Function TableIdentifier(tableType As Type) As IIdentifier
        Return tableType.GetAttribute(Of TableNameAttribute)?.TableIdentifier
    End Function

    <Extension>
    Public Function MaxLength(prop As PropertyInfo) As Nullable(Of Integer)
        ' Enum columns hold the name as text and are capped at 20 characters.
        If prop.PropertyType.NotNullableType.IsEnum Then Return 20
        If prop.PropertyType.IsIn(GetType(String), GetType(Uri)) Then
            ' An attribute on the property overrides one on the class; with neither, no limit is
            ' set.
            If prop.HasAttribute(Of MaxLengthAttribute) Then
                Return prop.GetAttribute(Of MaxLengthAttribute).MaxLength
            ElseIf prop.DeclaringType.HasAttribute(Of MaxLengthAttribute) Then
                Return prop.DeclaringType.GetAttribute(Of MaxLengthAttribute).MaxLength
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Añade una columna a una tabla asignándole el tipo más adecuado disponible en nuestra estructura de datos para albergar la información.
    ''' Este tipo puede diferir del que tiene la estructura de la aplicación. Por ejemplo, para los campos enumeraciones se utiliza un String, en lugar de un Integer interno del computador.
    ''' </summary>
    <Extension>
    Public Function AddColumn(dt As DataTable, prop As PropertyInfo) As DataColumn
        Dim newType = NotNullableDataColumnType(prop.PropertyType)
        ' A DataColumn cannot hold Nullable(Of T), so the column gets the underlying type, and
        ' enums and Uri get String; Integer? becomes an Integer column and a nullable enum a
        ' String column.
        Dim column = dt.Columns.Add(prop.Name, newType)
        Dim n = prop.MaxLength
        ' Without a known length the column keeps the DataColumn default of no limit.
        If n IsNot Nothing Then column.MaxLength = n
        Return column
    End Function

    ''' <summary>
    ''' Permite añadir columnas con una sintaxis más sencilla, de forma que se puedan introducir varias columnas separadas por ";" y que cada una de ellas sea una palabra, en que primero aparezca su nombre y segundo su tipo de datos expresado en sintaxis SQL.
    ''' Importante: Como aquí no pasan los nombres por la función NameTranslate, no se traducen según la lengua de la que se trate.
    ''' Sin embargo, no tiene ninguna importancia, puesto que los DataTables son lenguaje-independientes y los datos también, sólo es importante al traducir a la codificación final.
    ''' </summary>
    <Extension>
    Public Sub AddColumns(dt As DataTable, columnsDefinition As String)
        ' Definitions look like "Id int;Name nvarchar"; a single word is just the type and the
        ' column is named by position, so "int" given as third column becomes "Column3".
        For Each expression In columnsDefinition.Split(";")
            Dim words = expression.Words
            If words.Count > 2 Then Throw New SydadexException(String.Format(Language.Literals.IncorrectNameDefinitionParameterBetweenParentheses, expression))
            Dim name = If(words.Count = 1, $"Column{dt.Columns.Count + 1}".NoTranslate, words.First)
            Dim datatype = words.Last.ToDataType.NetType
            dt.Columns.Add(name, datatype)
        Next
    End Sub

    ''' <summary>
    ''' Añade las columnas pasadas a la tabla indicada.
    ''' </summary>
    <Extension>
    Public Sub AddColumns(dt As DataTable, properties As IEnumerable(Of PropertyInfo))
        For Each prop In properties
            dt.AddColumn(prop)
        Next
    End Sub

    ''' <summary>
    ''' Añade las filas pasadas a la tabla indicada.
    ''' </summary>
    <Extension>
    Public Sub AddRows(dt As DataTable, rows As IEnumerable(Of DataRow))
        For Each dr In rows.EmptyIfNull
            ' DataRowCollection.Add throws if a row already belongs to another table, so rows must
            ' be new rows of dt.
            dt.Rows.Add(dr)
        Next
    End Sub

    ''' <summary>
    ''' Devuelve el nombre humanizado de un tipo de dato.
    ''' </summary>
    <Extension>
    Public Function HumanName(dataType As Type) As String
        Dim nt As String = "IEnumerable<{0}>".NoTranslate
        ' List(Of List(Of Foo)) gives "IEnumerable<IEnumerable<Foo>>"; arrays and other types keep
        ' their .NET name.
        If dataType.IsSpecificTypeOf(GetType(IEnumerable(Of ))) Then Return String.Format(nt, HumanName(dataType.GenericArgumentType))
        If dataType.IsSpecificTypeOf(GetType(List(Of ))) Then Return String.Format(nt, HumanName(dataType.GenericArgumentType))
        Return dataType.Name
    End Function

    ''' <summary>
    ''' Indica si un tipo tiene como principal propiedad Text las DralaZa.
    ''' </summary>
    <Extension>
    Public Function HasDataProperty(dataType As Type) As String
        Return dataType.Implements(Of IHasDataProperty)
    End Function

    ''' <summary>
    ''' Devuelve una lista con las propiedades indicadas.
    ''' </summary>
    <Extension>
    Public Function GetPropertiesByName(dataType As Type, names As IEnumerable(Of String)) As List(Of PropertyInfo)
        Return names.Select(Function(name) dataType.GetPropertyByName(name)).SkipNulls.ToList
    End Function

    ''' <summary>
    ''' Establece en una propiedad el valor de la de un objeto en un DataRow.
    ''' </summary>
    <Extension>
    Public Sub SetPropertyInfo(dr As DataRow, prop As PropertyInfo, instance As Object)
        Dim v = prop.Get(instance)
        ' Enums are written as their name to match the String column that AddColumn creates for
        ' them; a null value skips the conversion because Nothing.IsEnum counts as False.
        If v?.GetType.IsEnum Then v = v.ToString
        dr(prop.Name) = v
    End Sub

    ''' <summary>
    ''' Permite obtener el tipo de datos de TypeScript.
    ''' </summary>
    <Extension()>
    Public Function TypescriptType(t As Type) As String
        'Este código es necesario para permitir crear interfaces sobre la base de ejecución de Typescript que requieren estos datos 
        'para crear elementos tales como los Schemas. Aunque esta funcionalidad quedó al final incompleta en su realización.
        If t Is Nothing Then Return "any"

        'Tipos primitivos de TypeScript
        If t Is GetType(String) Then Return "string"
        If t Is GetType(Uri) Then Return "string"
        If t Is GetType(Boolean) Then Return "boolean"
        If t Is GetType(Date) Then Return "Date"
        If t Is GetType(DateTimeOffset) Then Return "Date"
        If t Is GetType(Object) Then Return "any"

        ' Soporte para Nullable<T>: unión con null
        If t.IsNullableType Then
            Dim underlyingType = t.NullableUnderlyingType
            ' Integer? gives "number | null".
            Return $"{underlyingType.TypescriptType} | null".NoTranslate
        End If

        ' Manejo de enumeraciones
        If t.IsEnum Then Return "string"

        ' Manejo de tipos numéricos
        If t.IsNumericType Then Return "number"

        ' Manejo de colecciones (IDictionary y IEnumerable)
        If t.Implements(Of IDictionary) Then
            ' Expects at least two generic arguments; the value type is written by its .NET name,
            ' so Dictionary(Of String, Integer) gives "Record<string,Int32>".
            Dim keyType = t.GetGenericArguments.First
            Dim valueType = t.GetGenericArguments.ElementAt(1)
            Return $"Record<{keyType.TypescriptType},{valueType.Name}>".NoTranslate
        End If

        If t.IsGenericEnumerableType Then Return $"Array<{t.GenericArgumentType.TypescriptType}>".NoTranslate

        ' Campos adicionales como objeto
        Dim sb As New StringBuilder
        sb.AppendLine("{")
        For Each prop In t.GetSerializableProperties
            Dim n = prop.Name
            ' Property names with spaces must be quoted to be valid TypeScript keys.
            If n.Contains(" ") Then n = n.EntrecomillaDoble
            sb.AppendLine($"{n}: {prop.PropertyType.TypescriptType}".Tab4) 'Esto no hace falta: Si hubiese que poner un ?. Pero Typescript no lo incluye. Luego, si pudiese ser null, habría que poner | null en el tipo de dato.
        Next
        sb.Append("}")
        Return sb.ToString
    End Function

    <Extension>
    Public Function ToJsonSchemaObject(t As Type) As JsonObject
        'Este es el estándar con el que tenemos que trabajar para utilizar SystemJson para los Schemas.
        'No se trata de poner estos Schemas en nuestras clases, sino de que el sistema pueda interpretar los tipos de datos de los objetos cuando se transmiten por la Web.
        Dim n As New JsonObject

        ' Tipos primitivos
        If t Is Nothing Then
            n("type") = "null"
        ElseIf t Is GetType(String) OrElse t Is GetType(Uri) Then
            n("type") = "string"
        ElseIf t Is GetType(Boolean) Then
            n("type") = "boolean"
        ElseIf t Is GetType(Date) OrElse t Is GetType(DateTimeOffset) Then
            n("type") = "string"
            n("format") = "date-time" ' JSON Schema estándar
        ElseIf t.IsEnum Then
            n("type") = "string"
            n("enum") = New JsonArray(t.GetEnumNames.Select(Function(name) CType(JsonValue.Create(name), JsonNode)).ToArray) ' Enumeraciones
        ElseIf t.IsNumericWithoutDecimalsType Then
            n("type") = "integer"
            ' Only Long and ULong are marked int64; every other integer type, including UInteger,
            ' is marked int32.
            If t Is GetType(Long) OrElse t Is GetType(ULong) Then
                n("format") = "int64"
            Else
                n("format") = "int32"
            End If
        ElseIf t.IsNumericType Then
            ' Decimal gets "number" with no format.
            n("type") = "number"
            If t Is GetType(Double) Then
                n("format") = "double"
            ElseIf t Is GetType(Single) Then
                n("format") = "float"
            End If
        ElseIf t.IsNullableType Then
            'Esto no lo hemos probado pero creemos que así quedaría:
            Dim nn = t.NullableUnderlyingType.ToJsonSchemaObject
            n("anyOf") = New JsonArray(nn, New JsonObject From {{"type", "null"}})
        ElseIf t.Implements(Of IDictionary) Then
            Dim keyType = t.GetGenericArguments.First
            Dim valueType = t.GetGenericArguments.ElementAt(1)
            n("type") = "object"
            n("additionalProperties") = valueType.ToJsonSchemaObject
        ElseIf t.IsGenericEnumerableType Then
            n("type") = "array"
            n("items") = t.GenericArgumentType.ToJsonSchemaObject
        Else
            ' Campos adicionales
            n("type") = "object"
            Dim properties As New JsonObject
            Dim requiredFields As New List(Of String)
            For Each prop In t.GetSerializableProperties
                Dim nn = prop.PropertyType.ToJsonSchemaObject
                properties(prop.Name) = nn
            Next
            n("properties") = properties
        End If

        Return n
    End Function

    <Extension>
    Public Function JsonSerializerOptions(tipo As Type) As JsonSerializerOptions
        Dim options = Device.JsonSerializerOptions
        ' For List(Of Foo) or IEnumerable(Of Foo) the options of Foo apply, so its naming policy
        ' is used for the collection.
        If TrivialTType(tipo) IsNot Nothing Then Return JsonSerializerOptions(TrivialTType(tipo))
        Dim att = tipo.GetAttribute(Of JsonNamingPolicyAttribute)
        ' Without the attribute the policy is Nothing, which leaves property names as declared.
        options.PropertyNamingPolicy = att?.Policy
        Return options
    End Function

    ''' <summary>
    ''' Devuelve el tipo trivial cuando se trata de Enumerables generadores de Listas o IEnumerables.
    ''' </summary>
    Public Function TrivialTType(tipo As Type) As Type
        Dim options = Device.JsonSerializerOptions
        If Not tipo.IsGenericEnumerableType Then Return Nothing
        ' Only IEnumerable(Of ) and List(Of ) are reduced to their element type; other collections
        ' give Nothing.
        If GenericTypeDefinition(tipo) Is GetType(IEnumerable(Of )) Then Return tipo.GenericArgumentType
        If GenericTypeDefinition(tipo) Is GetType(List(Of )) Then Return tipo.GenericArgumentType
        Return Nothing
    End Function

    <Extension()>
    Public Function MakeNullable(tipo As Type) As Type
        If tipo.IsNullableType Then Return tipo
        ' String already accepts Nothing; any other reference type reaches MakeGenericType, which
        ' throws because Nullable(Of T) needs a value type.
        If tipo Is GetType(String) Then Return tipo
        Return GetType(Nullable(Of )).MakeGenericType(tipo)
    End Function

    ''' <summary>
    ''' Crea un tipo de array de elementos de una clase.
    ''' </summary>
    <Extension>
    Public Function CreateArray(arrayType As Type, length As Integer) As [Array]
        ' arrayType is the element type: CreateArray(GetType(Integer), 3) gives an Integer array
        ' of three zeros.
        Return [Array].CreateInstance(arrayType, length)
    End Function

    ''' <summary>
    ''' Explora todas las clases relacionadas por *herencia** o *implementación de interfaces** hasta llegar al primer obieto, que es *Object*.
    ''' También sirve para explorar si una clase genérica que está implementada varias veces con diversos tipos.
    ''' </summary>
    <Extension>
    Public Iterator Function BaseTypesAndInterfaces(subtype As Type) As IEnumerable(Of Type)
        For Each type In {subtype}.Concat(subtype.BaseTypes)
            Yield type
            For Each interf In type.GetImmediateInterfaces
                Yield interf
            Next
        Next
    End Function

End Module
