' Reflection helpers used by the serializer and query layer. They classify types, find attributes,
' constructors, serializers and concrete implementations, and convert parsed script values into
' instances of a requested type. Many lookups are memoized per type in module-level concurrent
' dictionaries through GetOrAdd. InheritorsSequence is the shared ordering: serializer lookup, SDL
' base-type search and constructor tie-breaking each walk it and take the first match. CreateFrom
' is the central converter. It tries a fixed chain of cases, unwraps wrapper values and recurses,
' and falls back to a constructor that takes the value's type. Several ambiguous situations throw
' CronoException or QueryException instead of picking one candidate.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Reflection

Public Module ExtensionesDeType

    ''' <summary>
    ''' Keeps only the properties for which IsSerializable holds and sorts them by
    ''' SerializationOrder. Properties with equal order keep the position GetAllProperties gave
    ''' them, so for an interface the inherited properties come before its own. The list is stored
    ''' under the type's FullName string, not the Type, so two types with the same FullName share
    ''' one entry.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetSerializableProperties(t As Type) As IEnumerable(Of PropertyInfo)
        Return DicGetSerializableProperties.GetOrAdd(t.FullName, Function()
                                                                     ' Materialized once so that the tie-break below can
                                                                     ' look up each property's original position with
                                                                     ' IndexOf.
                                                                     Dim res As List(Of PropertyInfo) = GetAllProperties(t).ToList
                                                                     Return res.Where(Function(p) p.IsSerializable).OrderBy(Function(p) p.SerializationOrder).ThenBy(Function(p) res.IndexOf(p)).ToList
                                                                 End Function)
    End Function

    ''' <summary>
    ''' True when a tipo1 value can be assigned to a tipo2 variable, or when tipo2 derives from
    ''' tipo1, so the test accepts either direction of the hierarchy.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Es(tipo1 As Type, tipo2 As Type) As Boolean
        Return tipo2.IsAssignableFrom(tipo1) OrElse tipo2.IsSubclassOf(tipo1)
    End Function

    Private DicGetSerializableProperties As New ConcurrentDic(Of String, IEnumerable(Of PropertyInfo))

    ''' <summary>
    ''' Takes the name from the SDL attribute of the type's serialization type (see
    ''' SerializationType). A class without its own SDL therefore reports the name of the nearest
    ''' type in its InheritorsSequence that declares one. A type with no SDL anywhere gives
    ''' String.Empty rather than Nothing. The result is stored per type.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function SdlName(t As Type) As String
        Return DicSdlName.GetOrAdd(t, Function()
                                          Dim a As SDL = SdlAttribute(t)
                                          If a IsNot Nothing Then
                                              Return a.Name
                                          Else
                                              Return String.Empty
                                          End If
                                      End Function)
    End Function

    ''' <summary>
    ''' Binds to the Type overload of GetAttribute below, so an attribute found on an implemented
    ''' interface also counts.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function HasAttribute(Of T As Attribute)(Type As Type) As Boolean
        Return GetAttribute(Of T)(Type) IsNot Nothing
    End Function

    ''' <summary>
    ''' Member overload with no cache and no interface search; properties reach it through
    ''' HasAttribute(MemberInfo), as in GetPropertiesWithAttribute.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetAttribute(Of T As Attribute)(info As MemberInfo) As T
        Return info.GetCustomAttribute(Of T)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function HasAttribute(Of T As Attribute)(info As MemberInfo) As Boolean
        Return GetAttribute(Of T)(info) IsNot Nothing
    End Function


    Private ReadOnly DicSdlName As New ConcurrentDic(Of Type, String)

    ''' <summary>
    ''' Searches the type and its base classes first, then each implemented interface in
    ''' GetInterfaces order, and returns the first match. The interface pass is needed because
    ''' GetCustomAttributes with inherit set to True does not report attributes applied to an
    ''' interface the class implements. The lookup goes through DicGetAttribute.GetOrAdd.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetAttribute(Of T As Attribute)(type As Type) As T
        Return DicGetAttribute.GetOrAdd(Of T)(type, Function() As T
                                                  Dim att As Object = type.GetCustomAttributes(GetType(T), True).FirstOrDefault
                                                  If att Is Nothing Then
                                                      ' Reached only when neither the type nor any base
                                                      ' class carries T; the first interface that has T
                                                      ' wins.
                                                      For Each i As System.Type In type.GetInterfaces
                                                          att = i.GetCustomAttributes(GetType(T), True).FirstOrDefault
                                                          If att IsNot Nothing Then Return att
                                                      Next
                                                  End If
                                                  Return att
                                              End Function)
    End Function

    ''' <summary>
    ''' Counts only attributes declared directly on this type; an attribute on a base class is
    ''' ignored. SdlAttribute depends on this so that SDL is read at the level where it is declared.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetNotInheritedAttribute(Of T As Attribute)(type As Type) As T
        Return GetNotInheritedAttributeOf(type, GetType(T))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetNotInheritedAttributeOf(type As Type, attType As Type) As Object
        Return type.GetCustomAttributes(attType, False).FirstOrDefault
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function HasNotInheritedAttribute(Of T As Attribute)(type As Type) As Boolean
        Return GetNotInheritedAttribute(Of T)(type) IsNot Nothing
    End Function
    Private ReadOnly DicGetAttribute As New ConcurrentDic(Of Type, Attribute)

    ''' <summary>
    ''' Covers public properties only, the default of Type.GetProperties. The evaluation is lazy, so
    ''' the reflection runs again each time the result is enumerated.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetPropertiesWithAttribute(Of T As Attribute)(type As Type) As IEnumerable(Of PropertyInfo)
        Return type.GetProperties.Where(Function(p) p.HasAttribute(Of T))
    End Function

    ''' <summary>
    ''' Works in two steps: first find the nearest type in InheritorsSequence that declares SDL
    ''' itself, then read that declaration. The result is Nothing when no type in the sequence
    ''' declares SDL.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function SdlAttribute(t As Type) As SDL
        Dim tipo As Type = SerializationType(t)
        If tipo Is Nothing Then Return Nothing
        Return GetNotInheritedAttribute(Of SDL)(tipo)
    End Function

    ''' <summary>
    ''' Returns the first type, in InheritorsSequence order, that declares T directly. The order is
    ''' the type itself, then the interfaces it introduces, then its base class and that class's own
    ''' new interfaces, and so on upward.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetBaseTypeWithAttribute(Of T As Attribute)(itemType As Type) As Type
        For Each tipo As Type In itemType.InheritorsSequence
            If tipo.HasNotInheritedAttribute(Of T) Then Return tipo
        Next
        Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function SerializationType(t As Type) As Type
        ' Cached per type, so each type's InheritorsSequence is walked for SDL only once.
        Return DicSerializationType.GetOrAdd(t, Function() t.GetBaseTypeWithAttribute(Of SDL))
    End Function

    Private ReadOnly DicSerializationType As New ConcurrentDic(Of Type, Type)

    <System.Runtime.CompilerServices.Extension>
    Public Function HasSdl(t As Type) As Boolean
        Return SerializationType(t) IsNot Nothing
    End Function

    ''' <summary>
    ''' Also true when t itself carries SDL, because InheritsOrImplements accepts the type itself.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function HasInheritorsOrImplementatorsWithSdl(t As Type) As Boolean
        Return Not InheritorsOrImplementatorsWithSdl(t).IsNullOrEmpty
    End Function

    ''' <summary>
    ''' Scans CurrentDomain.AllSdlTypes on every call, with no cache. Ordering by
    ''' SerializationPriority and then by FullName makes the result deterministic when several
    ''' implementations exist.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InheritorsOrImplementatorsWithSdl(baseType As Type) As IEnumerable(Of Type)
        Return CurrentDomain.AllSdlTypes.Where(Function(t) t.InheritsOrImplements(baseType)).OrderBy(Function(t) SerializationPriority(t)).ThenBy(Function(t) t.FullName).ToList
    End Function

    ''' <summary>
    ''' For an interface, collects the matching constructor from each concrete implementation,
    ''' prunes the candidates as noted below and requires at most one. For a class, the default
    ''' binder may also accept a constructor whose parameter is a base class or interface of
    ''' constructorType. It throws AmbiguousMatchException when two constructors fit equally well.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetConstructorOf(type As Type, constructorType As Type) As ConstructorInfo
        If type.IsInterface Then
            Dim res As List(Of ConstructorInfo) = ConcreteTypes(type).Select(Function(t) t.GetConstructorOf(constructorType)).SkipNulls.ToList
            ' A subclass of another candidate (the same constructor, inherited) yields to its base.
            res = res.Where(Function(c) Not res.Any(Function(o) o IsNot c AndAlso c.DeclaringType.IsSubclassOf(o.DeclaringType))).ToList
            ' Example: unrelated implementations A and B that both take constructorType leave two
            ' entries and throw. If B derives from A, B's entry is dropped and A's constructor is
            ' returned.
            If res.Count > 1 Then Throw New CronoException($"Existen varios constructores posibles de {type.ToString} a partir de {constructorType.ToString}")
            Return res.SingleOrDefault
        Else
            Return type.GetConstructor({constructorType})
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function HasConstructorOf(type As Type, constructorType As Type) As Boolean
        Return GetConstructorOf(type, constructorType) IsNot Nothing
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function HasConstructor(Of T)(type As Type) As Boolean
        Return HasConstructorOf(type, GetType(T))
    End Function

    ''' <summary>
    ''' Read through the Type overload of GetAttribute, so a priority placed on an implemented
    ''' interface also applies to the class. Without the attribute, the priority is Normal.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function SerializationPriority(t As Type) As SerializationPriorities
        Dim att As SerializationPriorityAttribute = GetAttribute(Of SerializationPriorityAttribute)(t)
        If att IsNot Nothing Then Return att.Priority
        Return SerializationPriorities.Normal
    End Function

    ''' <summary>
    ''' On an interface, GetInterfaces returns every ancestor interface, not just the direct ones.
    ''' Sorting by each ancestor's own interface count puts the most derived ancestor first.
    ''' Example: IC inherits IB and IB inherits IA; IC gives IB (one ancestor) and then IA (none).
    ''' Classes give an empty array.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function BaseInterfacesTypes(interfaceType As Type) As IEnumerable(Of Type)
        If interfaceType.IsInterface Then
            Return interfaceType.GetInterfaces().OrderByDescending(Function(i) i.GetInterfaces.Count).ToList
        Else
            Return {}
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function BaseInterfaceType(interfaceType As Type) As Type
        Return BaseInterfacesTypes(interfaceType).FirstOrDefault
    End Function

    ''' <summary>
    ''' Returns the parent in either kind of hierarchy: for an interface, its most derived ancestor
    ''' interface; otherwise, the base class. Object, and interfaces without ancestors, give
    ''' Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function BasicType(classType As Type) As Type
        If classType.IsInterface Then
            Return BaseInterfaceType(classType)
        Else
            Return classType.BaseType
        End If
    End Function

    ''' <summary>
    ''' Type.GetProperties on an interface lists only the members it declares itself. On a class it
    ''' already includes the inherited public properties. For interfaces, the ancestors' properties
    ''' are therefore gathered first, recursively, and the type's own properties are appended last.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetAllProperties(t As Type) As List(Of PropertyInfo)
        Dim props As New List(Of PropertyInfo)
        If t.IsInterface Then
            ' Seeded with the interface's own property names. An ancestor property redeclared here
            ' is skipped, and among ancestors the first one in BaseInterfacesTypes order provides
            ' each name.
            Dim ancestorPropNames As List(Of String) = t.GetProperties.Select(Function(p) p.Name).ToList
            For Each ancestor As Type In t.BaseInterfacesTypes
                For Each p As PropertyInfo In ancestor.GetAllProperties
                    If Not ancestorPropNames.Contains(p.Name) Then
                        props.Add(p)
                        ancestorPropNames.Add(p.Name)
                    End If
                Next
            Next
        End If
        props.AddRange(t.GetProperties)
        Return props
    End Function


    ''' <summary>
    ''' Matches with IsNamed over GetAllProperties, so on an interface the inherited properties are
    ''' found too. More than one match throws CronoException; no match gives Nothing. The answer is
    ''' stored through a GetOrAdd keyed by both the type and the name.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetPropertyByName(tipo As Type, ByVal name As String) As PropertyInfo
        Return DicGetPropertyByName.GetOrAdd(tipo, name, Function()
                                                             Dim tpoProps As List(Of PropertyInfo) = tipo.GetAllProperties
                                                             Dim propList As List(Of PropertyInfo) = tpoProps.Where(Function(p) p.IsNamed(name)).ToList
                                                             If propList.Count > 1 Then Throw New CronoException($"El tipo {tipo.ToString} tiene la propiedad '{name}' repetida.")
                                                             Dim pInfo As PropertyInfo = propList.SingleOrDefault
                                                             Return pInfo
                                                         End Function)
    End Function
    Private ReadOnly DicGetPropertyByName As New ConcurrentDic(Of String, PropertyInfo)


    <System.Runtime.CompilerServices.Extension>
    Public Function IsNullableType(tipo As Type) As Boolean
        Return tipo.IsGenericType AndAlso tipo.GetGenericTypeDefinition Is GetType(Nullable(Of ))
    End Function

    ''' <summary>
    ''' Example: Integer? gives Integer; Integer and String give Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function NullableUnderlyingType(tipo As Type) As Type
        Return If(tipo.IsNullableType, Nullable.GetUnderlyingType(tipo), Nothing)
    End Function

    ''' <summary>
    ''' When arg is Nothing, the public parameterless constructor is chosen. Otherwise the match
    ''' uses arg's runtime type through the default binder, which can also accept a parameter typed
    ''' as a base class or interface of it. Unlike the single-Type overload further down, this one
    ''' does not handle an AmbiguousMatchException.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetConstructor(type As Type, Optional arg As Object = Nothing) As Reflection.ConstructorInfo
        Return type.GetConstructor(If(arg Is Nothing, System.Type.EmptyTypes, {arg.GetType}))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ExistsConcreteType(type As Type) As Boolean
        Return type.ConcreteType IsNot Nothing
    End Function

    ''' <summary>
    ''' Resolves in this order. A concrete class is its own answer. An IEnumerable(Of X) becomes
    ''' List(Of X). Otherwise the concrete classes assignable to the type are collected, and when
    ''' there are several, only those with the smallest SerializationPriority are kept. More than
    ''' one survivor throws CronoException. None gives Nothing, which Create reports as an error.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ConcreteType(type As Type) As Type
        Return DicConcreteType.GetOrAdd(type, Function(originalType)
                                                  If originalType.IsConcreteType Then Return originalType
                                                  ' Checked before the assembly scan; otherwise every
                                                  ' collection class assignable to IEnumerable(Of X)
                                                  ' would compete as a candidate.
                                                  If originalType.IsSpecificTypeOf(GetType(IEnumerable(Of ))) Then Return GetType(List(Of )).MakeSpecificType(originalType.SpecificArgumentType)
                                                  Dim posibles As List(Of Type) = originalType.ConcreteTypes.ToList
                                                  If posibles.Count > 1 Then
                                                      ' Example: two implementations at different
                                                      ' priorities leave only the one with the smaller
                                                      ' value. Two at the same smallest priority still
                                                      ' leave two, and the next check throws.
                                                      Dim minSerialization As SerializationPriorities = posibles.Select(Function(c) c.SerializationPriority).Min
                                                      posibles = posibles.Where(Function(c) c.SerializationPriority = minSerialization).ToList
                                                  End If
                                                  If posibles.Count > 1 Then Throw New CronoException($"No existe un única clase concreta de '{originalType.ToString}'")
                                                  Return posibles.SingleOrDefault
                                              End Function)
    End Function

    ''' <summary>
    ''' Resolves the concrete class first, so Create on an interface instantiates its single
    ''' implementation. The constructor is chosen by arg's runtime type, or the parameterless one is
    ''' used when arg is Nothing. Exceptions raised inside the constructor reach the caller
    ''' unwrapped, through the ConstructorInfo overload of InvokeConstructor.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Create(type As Type, Optional arg As Object = Nothing) As Object
        Dim t As Type = ConcreteType(type)
        Dim constructor As Reflection.ConstructorInfo = If(t IsNot Nothing, GetConstructor(t, arg), Nothing)
        If t Is Nothing Then Throw New CronoException($"No existe una implementación concreta única del tipo '{type.ToString}'.")
        If constructor Is Nothing Then Throw New CronoException($"No existe un constructor adecuado de {t.ToString}")
        Return constructor.InvokeConstructor(arg)
    End Function

    Private DicConcreteType As ConcurrentDic(Of Type, Type) = New ConcurrentDic(Of Type, Type)

    ''' <summary>
    ''' Primitive numeric types, Boolean, Char, String, DateTime, Decimal, DBNull and enums
    ''' implement IConvertible. CreateFrom tests both sides with this before it tries
    ''' Convert.ChangeType.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function EsConvertible(tipo As Type) As Boolean
        Return GetType(IConvertible).IsAssignableFrom(tipo)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function TryCreateFrom(returnType As Type, valor As Object) As Object
        Return [Try](Function() returnType.CreateFrom(valor), Nothing)
    End Function

    ''' <summary>
    ''' Converts a parsed or runtime value to returnType. The cases below are tried strictly in
    ''' order, and the first that applies returns. Many cases unwrap one layer of the value and call
    ''' CreateFrom again. Identity and assignability are checked before deserializers, so a value
    ''' that already fits is returned as is. baseDirectory is forwarded to deserializers and to
    ''' created IBaseDirectory objects, but several recursive calls pass Nothing instead.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function CreateFrom(returnType As Type, valor As Object, Optional baseDirectory As GenericPathString = Nothing) As Object
        ' Nothing stays Nothing for a reference type. For a value type the next line supplies the
        ' default: Integer gets 0 and Integer? gets Nothing.
        If valor Is Nothing And Not returnType.IsValueType Then Return valor
        ' A NullValue is treated like Nothing. It also maps to Nothing for reference types,
        ' through DefaultValue.
        If valor Is Nothing OrElse TypeOf (valor) Is NullValue Then Return returnType.DefaultValue
        If returnType Is valor.GetType Then Return valor
        If returnType.IsAssignableFrom(valor.GetType) Then Return valor
        ' HasDeserializer throws when a deserializer exists but has no constructor for the value's
        ' type. When the value is an IExpression or DBNull it returns False instead, and
        ' conversion continues below.
        If returnType.HasDeserializer(valor) Then Return returnType.GetDeserializer(valor, baseDirectory).Deserialize
        ' A constant expression is reduced to its value and converted again. This is skipped when
        ' the target is IExpression(Of T); that target keeps the expression and is handled by
        ' CreateExpressionOrValue further down.
        If Not returnType.IsExpressionOf AndAlso TypeOf valor Is IExpression AndAlso CType(valor, IExpression).IsConstant Then Return CreateFrom(returnType, CType(valor, IExpression).ConstantValue, baseDirectory)
        If TypeOf (valor) Is IExpression AndAlso CType(valor, IExpression).IsNull Then Return Nothing
        ' Must come before the next line: a StatementList bound for Expression is wrapped whole in
        ' an ExpressionUnary instead of having its Instrucciones converted.
        If TypeOf (valor) Is StatementList And returnType Is GetType(Expression) Then Return New ExpressionUnary(valor)
        If TypeOf (valor) Is StatementList Then Return returnType.CreateFrom(CType(valor, StatementList).Instrucciones, baseDirectory)
        ' Enums are parsed from the value's text with ToEnum.
        If returnType.IsEnum Then Return valor.ToString.ToEnum(returnType, Nothing)
        ' Converts to the underlying type, so Integer? is produced as a converted Integer.
        ' baseDirectory is not forwarded here.
        If returnType.IsNullableType Then Return returnType.NullableUnderlyingType.CreateFrom(valor)
        If TypeOf (valor) Is UriLiteralValue Then Return returnType.CreateFrom(CType(valor, UriLiteralValue).Uri, baseDirectory)
        If returnType.IsExpressionOf Then Return returnType.CreateExpressionOrValue(valor)
        If TypeOf (valor) Is ExpressionUnary Then Return CreateFrom(returnType, CType(valor, ExpressionUnary).ToValue, baseDirectory)
        ' Comes after the single-value unwrappers above, so a generic collection target receives
        ' the value whole. CreateEnumerable then converts each element to the element type.
        If returnType.IsGenericEnumerableType Then Return returnType.CreateEnumerable(valor, baseDirectory)
        If returnType Is GetType(SelectStm) And TypeOf (valor) Is UnionStatement Then Return CType(valor, UnionStatement).SelectStatement
        ' Reached only when every case above has failed. For example, a boxed Integer 5 with
        ' target Double becomes 5.0 through Convert.ChangeType, and an incompatible pair raises
        ' the exception Convert.ChangeType throws.
        If valor.GetType.EsConvertible And returnType.EsConvertible Then Return Convert.ChangeType(valor, returnType)
        ' This case and the next three each remove one wrapper (the wrapped Value, or the
        ' dictionary of expressions built from assignments) and pass the result to CreateFrom
        ' again without a base directory.
        If TypeOf (valor) Is GenericObjectValue Then Return returnType.CreateFrom(CType(valor, GenericObjectValue).Value, Nothing)
        If TypeOf (valor) Is DeclareObjectStm Then Return returnType.CreateFrom(CType(valor, DeclareObjectStm).Value, Nothing)
        If TypeOf (valor) Is VariableAssignmentList Then Return returnType.CreateFrom(CType(valor, VariableAssignmentList).ToExpressionDictionary, Nothing)
        ' SydadexDeserializeOf receives returnType, and whatever it produces is passed through
        ' CreateFrom once more.
        If TypeOf (valor) Is ExpressionDictionary Then Return returnType.CreateFrom(CType(valor, ExpressionDictionary).SydadexDeserializeOf(returnType), Nothing)
        If returnType Is GetType(IExpression) Then Return Expression.Create(valor)
        If returnType.IsConstant AndAlso TypeOf (valor) Is IExpression AndAlso CType(valor, IExpression).IsConstant Then Return CType(valor, IExpression).GetExpressionValue
        If returnType Is GetType(ITableColumn) And TypeOf (valor) Is String Then Return TableColumn.Create(CStr(valor))
        If TypeOf (valor) Is StringValue Then Return returnType.CreateFrom(CType(valor, StringValue).Cadena, baseDirectory)
        If TypeOf (valor) Is NullValue Then Return returnType.CreateFrom(DBNull.Value)
        If returnType Is GetType(IAuthorization) Then Return GetType(Authorization).CreateFrom(valor)
        ' A FunctionValue whose name is EsEquivalente to the target's SDL name produces a fresh
        ' instance of the concrete type through its parameterless constructor. The function's
        ' contents are not used on this path.
        If TypeOf (valor) Is FunctionValue AndAlso CType(valor, FunctionValue).Name.EsEquivalente(returnType.SdlName) Then
            Dim t As Type = returnType.ConcreteType
            Return t.InvokeConstructor
        End If
        If valor Is DBNull.Value Then Return Nothing
        Dim tipoValor As Type = valor.GetType
        ' From here on, the value is handed to a constructor of returnType that accepts the
        ' value's type. For an interface target, that constructor comes from its single
        ' implementation that has one.
        Dim constructor As ConstructorInfo = returnType.GetConstructorOf(tipoValor)
        ' Fallback for instruction sequences: a constructor taking IEnumerable(Of ICronoConsulta)
        ' receives the elements cast one by one. The cast is deferred, so an element that is not
        ' an ICronoConsulta fails only when the new object enumerates it.
        If constructor Is Nothing And TypeOf (valor) Is IEnumerable(Of IInstruccion) Then
            constructor = returnType.GetConstructor({GetType(IEnumerable(Of ICronoConsulta))})
            If constructor IsNot Nothing Then
                valor = CType(valor, IEnumerable).Cast(Of Object).Select(Function(c) CType(c, ICronoConsulta))
            End If
        ElseIf constructor Is Nothing AndAlso TypeOf (valor) Is ScriptNode AndAlso Not (TypeOf (valor) Is Expression) Then
            constructor = returnType.GetConstructor({GetType(IExpression)})
            If constructor IsNot Nothing Then valor = CType(valor, ScriptNode).ToExpression
        End If
        If constructor IsNot Nothing Then
            Dim res As Object = constructor.InvokeConstructor(valor)
            ' The constructor receives only the value, so an object that keeps a base directory
            ' gets the caller's baseDirectory assigned afterwards.
            If TypeOf (res) Is IBaseDirectory Then CType(res, IBaseDirectory).BaseDirectory = baseDirectory
            Return res
        Else
            ' Last resort: a collection with at most one element, bound for a non-collection type,
            ' converts its only element. An empty collection converts Nothing, giving Nothing or
            ' the default of a value type. Example: a list holding just 7 converts 7. Two or more
            ' elements fall through to the exception.
            If Not returnType.IsEnumerableType AndAlso tipoValor.IsEnumerableType AndAlso CType(valor, System.Collections.IEnumerable).ToLista.Count <= 1 Then Return returnType.CreateFrom(CType(valor, System.Collections.IEnumerable).ToLista.SingleOrDefault)
            Throw New CronoException($"No se puede crear un  [{returnType.ToString}] a partir de [{tipoValor.ToString}]")
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsSystemObject(type As Type) As Boolean
        Return type.FullName = "System.Object"
    End Function

    ''' <summary>
    ''' Example: List(Of Integer) is a generic enumerable type. A non-generic class deriving from
    ''' List(Of Integer) is not, but it satisfies InheritsGenericEnumerableType below.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsGenericEnumerableType(type As Type) As Boolean
        Return type.IsEnumerableType AndAlso type.IsGenericType
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function InheritsGenericEnumerableType(type As Type) As Boolean
        Return type.IsEnumerableType AndAlso type.InheritsGenericType
    End Function

    ''' <summary>
    ''' Walks t and its base classes and returns the argument of the first one that has exactly one
    ''' generic argument. Example: a class deriving from List(Of Integer) gives Integer.
    ''' Dictionary(Of String, Integer) has two arguments and its base Object has none, so it gives
    ''' Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GenericArgumentType(t As Type) As Type
        Do While t IsNot Nothing
            If t.GetGenericArguments.Count = 1 Then Return t.GetGenericArguments.Single
            t = t.BaseType
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' String is excluded even though it implements IEnumerable, so text is treated as a single
    ''' value in CreateFrom and CreateEnumerable. The answer is stored per type.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsEnumerableType(type As Type) As Boolean
        Return DicIsEnumerableType.GetOrAdd(type, Function()
                                                      If type Is Nothing Then Return False
                                                      Return type IsNot GetType(String) AndAlso type.Implements(Of IEnumerable)()
                                                  End Function)
    End Function

    Private ReadOnly DicIsEnumerableType As ConcurrentDic(Of Type, Boolean) = New ConcurrentDic(Of Type, Boolean)

    ''' <summary>
    ''' Includes the type itself, then each base class up to Object.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InheritsGenericType(type As Type) As Boolean
        Do While type IsNot Nothing
            If type.IsGenericType Then Return True
            type = type.BaseType
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Returns an empty List(Of argumentType) typed as the non-generic IList, so items can be added
    ''' as Object. Adding an item of the wrong type raises ArgumentException from List's IList.Add.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function CreateList(argumentType As Type) As IList
        Return Activator.CreateInstance(GetType(List(Of )).MakeSpecificType(argumentType))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CreateList(argumentType As Type, items As IEnumerable(Of Object)) As IList
        Dim lista As IList = argumentType.CreateList
        For Each item As Object In items
            lista.Add(item)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' IEnumerable(Of X) is materialized as List(Of X). Any other generic definition is rebuilt
    ''' with the element type, so List(Of X) stays List(Of X). A collection value is converted
    ''' element by element, and any other value becomes a one-element collection. Because String is
    ''' not an enumerable type here, "abc" gives one item, not three characters.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function CreateEnumerable(returnType As Type, values As Object, Optional baseDirectory As GenericPathString = Nothing) As System.Collections.IEnumerable
        ' Script nodes are reduced to their value first, so a node that holds a list is enumerated
        ' as that list.
        If TypeOf (values) Is ScriptNode Then values = CType(values, ScriptNode).ToValue
        Dim argumentType As Type = returnType.GenericArgumentType()
        Dim specificType As Type
        Dim genericTypeDefinition As Type = returnType.GetGenericTypeDefinition
        If genericTypeDefinition Is GetType(IEnumerable(Of )) Then
            specificType = GetType(List(Of )).MakeSpecificType(argumentType)
        Else
            specificType = genericTypeDefinition.MakeSpecificType(argumentType)
        End If
        ' The specific type must have a public parameterless constructor and implement IList,
        ' because it is created by Activator and filled through IList.Add.
        Dim res As IList = Activator.CreateInstance(specificType)
        If values.GetType.IsEnumerableType Then
            For Each value As Object In CType(values, System.Collections.IEnumerable)
                ' ExpressionUnary elements are reduced to their value before conversion, one
                ' element at a time.
                If TypeOf (value) Is ExpressionUnary Then value = CType(value, ScriptNode).ToValue
                res.Add(argumentType.CreateFrom(value, baseDirectory))
            Next
        Else
            res.Add(argumentType.CreateFrom(values, baseDirectory))
        End If
        Return res
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsExpressionOf(returnType As Type) As Boolean
        Return returnType.IsGenericType AndAlso returnType.GetGenericTypeDefinition Is GetType(IExpression(Of ))
    End Function

    ''' <summary>
    ''' Builds an ExpressionOfValue(Of T) for a target IExpression(Of T). It is filled either with
    ''' an expression, to be evaluated later, or with a ready value of T. Any other target gives
    ''' Nothing. Expressions are tested first, so a value that is both an IExpression and a T is
    ''' stored as Expression. SelectStm and UnionStatement values are wrapped in an ExpressionUnary.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function CreateExpressionOrValue(returnType As Type, value As Object) As Object
        If Not returnType.IsExpressionOf Then Return Nothing
        Dim t As Type = returnType.GetGenericArguments.First
        Dim expr As IExpressionOfValue = Activator.CreateInstance(GetType(ExpressionOfValue(Of )).MakeSpecificType(t))
        If value.GetType.InheritsOrImplements(Of IExpression) Then
            expr.Expression = value
        ElseIf value.GetType.InheritsOrImplements(t) Then
            expr.ObjectValue = value
        ElseIf TypeOf (value) Is SelectStm Then
            expr.Expression = New ExpressionUnary(value)
        ElseIf TypeOf (value) Is UnionStatement Then
            expr.Expression = New ExpressionUnary(CType(value, UnionStatement).SelectStatement)
        Else
            ' A collection with at most one element is unwrapped, and the whole method is retried
            ' with that element. Other values are converted to T by CreateFrom and stored as
            ' ObjectValue.
            If value.GetType.IsEnumerableType AndAlso CType(value, IEnumerable).ToLista.Count <= 1 Then Return CreateExpressionOrValue(returnType, CType(value, IEnumerable).ToLista.SingleOrDefault)
            expr.ObjectValue = t.CreateFrom(value)
        End If
        Return expr
    End Function


    ''' <summary>
    ''' Determina si el tipo es anónimo y generado por el compilador.
    ''' </summary>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsAnonymousType(type As Type) As Boolean
        ' Requires both marks: the CompilerGenerated attribute, found through the Type overload
        ' and so possibly on an interface, and "AnonymousType" in the full name. A type without a
        ' FullName gives False.
        Return (type.GetAttribute(Of System.Runtime.CompilerServices.CompilerGeneratedAttribute) IsNot Nothing) AndAlso type.FullName?.Contains("AnonymousType")
    End Function


    ''' <summary>
    ''' Counts String and every value type, including structures and Nullable(Of T). CreateFrom uses
    ''' it to decide when a constant expression's value may be returned directly.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsConstant(type As Type) As Boolean
        Return type Is GetType(String) OrElse type.IsValueType
    End Function

    ''' <summary>
    ''' GetInterfaces includes interfaces inherited through base classes, but never the type itself.
    ''' A type of Nothing gives False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function [Implements](Of T)(type As Type) As Boolean
        If type Is Nothing Then Return False
        Return type.GetInterfaces.Contains(GetType(T))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function InheritsOrImplements(Of T)(type As Type) As Boolean
        Return type.InheritsOrImplements(GetType(T))
    End Function

    ''' <summary>
    ''' Looks strictly along the base-class chain. The type itself and interfaces are excluded.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function [Inherits](Of T)(type As Type) As Boolean
        Return type.BaseTypes.Contains(GetType(T))
    End Function

    ''' <summary>
    ''' Assignability test: true for the type itself, any base class and any implemented interface.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InheritsOrImplements(type As Type, type2 As Type) As Boolean
        Return type2.IsAssignableFrom(type)
    End Function

    ''' <summary>
    ''' The three serializer types are built directly from matching arguments. DoubleSerializer
    ''' accepts any numeric argument converted with CDbl, so an Integer 3 reaches it as 3.0. Every
    ''' other type gets the constructor chosen by arg's runtime type through the single-Type
    ''' GetConstructor overload, which can settle ambiguous matches; finding none throws
    ''' CronoException.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InvokeConstructor(t As Type, arg As Object) As Object
        If t Is GetType(IntegerSerializer) And TypeOf (arg) Is Integer Then
            Return New IntegerSerializer(CInt(arg))
        ElseIf t Is GetType(StringSerializer) And TypeOf (arg) Is String Then
            Return New StringSerializer(arg.ToString)
        ElseIf t Is GetType(DoubleSerializer) AndAlso arg.GetType.IsNumericType Then
            Return New DoubleSerializer(CDbl(arg))
        Else
            Dim constructor As ConstructorInfo = t.GetConstructor(arg.GetType)
            If constructor Is Nothing Then Throw New CronoException($"El tipo {t.ToString} no tiene un constructor con {arg?.GetType.ToString}")
            Return constructor.InvokeConstructor(arg)
        End If
    End Function

    ''' <summary>
    ''' Any failure gives Nothing, whether the parameterless constructor is missing or an exception
    ''' is thrown inside it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function TryInvokeConstructor(t As Type) As Object
        Try
            Return t.InvokeConstructor
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Uses public parameterless constructors only. Exceptions inside the constructor arrive
    ''' wrapped in TargetInvocationException, unlike the ConstructorInfo overload further down.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InvokeConstructor(t As Type) As Object
        Dim constructor As Reflection.ConstructorInfo = t.GetConstructor(System.Type.EmptyTypes)
        If constructor Is Nothing Then Throw New CronoException($"El tipo {t.ToString} no tiene un constructor sin argumentos")
        Return constructor.Invoke(New Object() {})
    End Function

    ''' <summary>
    ''' Only closed constructions match: List(Of Integer) against List(Of ) is True, while the open
    ''' List(Of ) itself is False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsSpecificTypeOf(type As Type, genericTypeDefinition As Type) As Boolean
        Return type.IsConstructedGenericType AndAlso type.GetGenericTypeDefinition Is genericTypeDefinition
    End Function

    ''' <summary>
    ''' Single throws for types with zero or several generic arguments. The callers in this module
    ''' first check a one-argument construction through IsSpecificTypeOf or a generic argument
    ''' count.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function SpecificArgumentType(specificType As Type) As Type
        Return specificType.GetGenericArguments.Single
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MakeSpecificType(Of T)(genericType As Type) As Type
        Return genericType.MakeSpecificType(GetType(T))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MakeSpecificType(genericType As Type, typeArgument As Type) As Type
        Return genericType.MakeGenericType(typeArgument)
    End Function

    ''' <summary>
    ''' Example: a concrete class deriving from Base(Of Integer), asked for Base(Of ), gives
    ''' Integer. For an interface definition the implemented interfaces are searched instead of the
    ''' base chain. Abstract classes and interfaces always give Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetArgumentFromConstructedGenericType(type As Type, constructionDefinition As Type) As Type
        If type.IsConcreteType Then
            For Each ancestors As Type In If(constructionDefinition.IsInterface, type.GetInterfaces, type.BaseTypes)
                If ancestors.IsSpecificTypeOf(constructionDefinition) Then Return ancestors.SpecificArgumentType
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks argument's InheritorsSequence from the most specific type. For each type it looks for
    ''' concrete classes constructed over exactly that type, and the first type with a single
    ''' construction returns it. Example: with no construction for Derived but exactly one for its
    ''' base class Base, the one built on Base is returned.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function FindConstruction(argument As Type, constructionDefinition As Type) As Type
        For Each t As Type In argument.InheritorsSequence
            Dim posibles As List(Of Type) = t.FindConstructions(constructionDefinition).ToList
            If posibles.Count = 1 Then Return posibles.Single
            ' Several constructions for the same type are narrowed by each candidate's
            ' GenericArgumentType, trying argument's sequence again in order. A single match wins,
            ' or the one DefaultClass candidate among several. The first ancestor that matches
            ' some candidates without deciding ends the search, and the exception reports the
            ' count.
            If posibles.Count > 1 Then
                For Each tAncestor As Type In argument.InheritorsSequence
                    Dim tAncestorPosibles As List(Of Type) = posibles.Where(Function(i) i.GenericArgumentType Is tAncestor).ToList
                    If tAncestorPosibles.Count = 1 Then Return tAncestorPosibles.Single
                    If tAncestorPosibles.Default IsNot Nothing Then Return tAncestorPosibles.Default
                    If tAncestorPosibles.Count <> 0 Then Exit For
                Next
                Throw New CronoException($"Existen {posibles.Count} construcciones de {constructionDefinition.ToString} para {t.ToString} ")
            End If
        Next
        Return Nothing
    End Function


    <System.Runtime.CompilerServices.Extension>
    Public Function HasSerializer(t As Type) As Boolean
        Return t.GetSerializerType IsNot Nothing
    End Function

    ''' <summary>
    ''' True only when a deserializer type exists and has a constructor for obj's runtime type. obj
    ''' must not be Nothing, because obj.GetType is called on it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function HasDeserializer(t As Type, obj As Object) As Boolean
        Dim ser As Type = t.GetDeserializerType
        If ser Is Nothing Then Return False
        Dim constr As ConstructorInfo = ser.GetConstructor(obj.GetType)
        If constr Is Nothing And Not TypeOf (obj) Is IExpression And Not TypeOf (obj) Is DBNull Then Throw New CronoException($"El tipo {t.ToString} no tiene un Serializer con constructor de {obj.GetType.ToString}.")
        Return constr IsNot Nothing
    End Function

    ''' <summary>
    ''' The default binder also accepts constructors whose parameter is a base class or interface of
    ''' constructorType. It throws AmbiguousMatchException when two fit equally, for example
    ''' constructors for IA and IB with an argument implementing both. The tie is broken by walking
    ''' constructorType's InheritorsSequence and taking the first single-parameter constructor whose
    ''' parameter is exactly the type reached. Without one, the exception is thrown again.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetConstructor(type As Type, constructorType As Type) As ConstructorInfo
        Dim res As ConstructorInfo
        Try
            res = type.GetConstructor({constructorType})
        Catch ex As System.Reflection.AmbiguousMatchException
            Dim constructores As List(Of ConstructorInfo) = type.GetConstructors().Where(Function(c) c.GetParameters.Count = 1).ToList
            For Each constrType As Type In constructorType.InheritorsSequence
                Dim a As ConstructorInfo = constructores.Where(Function(c) c.GetParameters.Single.ParameterType Is constrType).SingleOrDefault
                If a IsNot Nothing Then Return a
            Next
            Throw ex
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Returns the serializer registered in CurrentDomain.DicSerializers for the first type in t's
    ''' InheritorsSequence that has one. For Integer, the keys tried are Integer, ValueType and then
    ''' Object, since value types contribute no interfaces. ConcurrentDictionary.GetOrAdd may run
    ''' the factory more than once on simultaneous first calls, but only one result is stored.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetSerializerType(t As Type) As Type 'type to serializerType
        Return memSerializers.GetOrAdd(t, Function()
                                              Dim serializers As Dictionary(Of Type, Type) = CurrentDomain.DicSerializers
                                              For Each tt As Type In t.InheritorsSequence
                                                  If serializers.ContainsKey(tt) Then Return serializers(tt)
                                              Next
                                              Return Nothing
                                          End Function)
    End Function

    Private ReadOnly memSerializers As New Concurrent.ConcurrentDictionary(Of Type, Type)

    ''' <summary>
    ''' Crea una secuencia de todos los tipos que interactúan en la herencia de tipos de un tipo. Es decir, todos los tipos ancestros del tipo dado y sus interfaces. La secuencia termina con el tipo ancestral más básico.
    ''' </summary>
    ''' <param name="type">Es el tipo sobre el que se buscarán los ancestros.</param>
    ''' <returns>Es una secuencia de tipos.</returns>
    ''' <remarks>Se añade una capa final de ancestros donde los tipos son interfaces. Es decir, la secuencia acaba toda con una capa que es una unificación de las interfaces.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function InheritorsSequence(type As Type) As IEnumerable(Of Type)
        ' Each level adds the type and the interfaces it introduces, leaving out those its base
        ' class already has, then moves to the base class. Duplicates are skipped, and the walk
        ' stops at Nothing or at an anonymous type. Example: a class C deriving from Object with
        ' no interfaces gives C, Object.
        Dim res As New List(Of Type)
        Do While type IsNot Nothing AndAlso Not type.IsAnonymousType
            For Each item As Type In {type}.Concat(type.GetImmediateInterfaces)
                ' A type with one generic argument is not added as is. Instead, the same
                ' definition is constructed over each ancestor of its argument, so IEnumerable(Of
                ' Derived) also yields IEnumerable(Of Base) and IEnumerable(Of Object). This is
                ' skipped when the argument type itself is already in the list.
                If item.GetGenericArguments.Count = 1 Then
                    Dim itemArg As Type = item.GenericArgumentType
                    Dim definition As Type = item.GetGenericTypeDefinition
                    ' A constrained type parameter suppresses the expansion, which also means the
                    ' generic item itself is not added. MakeGenericType would throw for an
                    ' ancestor that breaks the constraint.
                    Dim constraint As Type = definition.GetGenericArguments.Single.GetGenericParameterConstraints.FirstOrDefault
                    If Not res.Contains(itemArg) Then
                        For Each iitem As Type In itemArg.InheritorsSequence
                            ' Constructed ancestors of the argument are skipped. For an argument
                            ' such as List(Of Integer), only its non-generic ancestors, such as
                            ' IList and Object, produce constructions.
                            If iitem.GetGenericArguments.Count = 0 And constraint Is Nothing Then
                                res.AddIfMissing(definition.MakeSpecificType(iitem))
                            End If
                        Next
                    End If
                Else
                    res.AddIfMissing(item)
                End If
            Next
            type = type.BaseType
        Loop
        Return res
    End Function


    ''' <summary>
    ''' Uses the registered serializer when it is also an IDeserializer. With none registered, a
    ''' type that has SDL implementations, itself included, gets BaseClassDeserializer(Of t). A
    ''' registered serializer that cannot deserialize gives Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetDeserializerType(t As Type) As Type 'type to serializerType
        Dim s As Type = t.GetSerializerType
        ' Implements returns False for Nothing, so a missing serializer falls through to the next
        ' test.
        If s.Implements(Of IDeserializer) Then Return s
        If s Is Nothing AndAlso t.HasInheritorsOrImplementatorsWithSdl Then Return GetType(BaseClassDeserializer(Of )).MakeSpecificType(t)
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives Nothing when neither t nor any type in its InheritorsSequence has a registered
    ''' serializer. Otherwise returns a new serializer built around obj, with the special cases of
    ''' InvokeConstructor(t, arg).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetSerializer(t As Type, obj As Object) As ISerializer
        Dim serType As Type = t.GetSerializerType
        Dim ret As ISerializer = If(serType IsNot Nothing, serType.InvokeConstructor(obj), Nothing)
        Return ret
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Function UseSdlSerializer(t As Type) As Boolean
        Return t.GetSerializerType Is GetType(SdlSerializer)
    End Function

    ''' <summary>
    ''' The deserializer is built around obj. Only file-system deserializers receive baseDirectory,
    ''' and a Nothing directory is assigned as is.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetDeserializer(t As Type, obj As Object, Optional baseDirectory As GenericPathString = Nothing) As IDeserializer
        Dim serType As Type = t.GetDeserializerType
        Dim ret As IDeserializer = If(serType IsNot Nothing, serType.InvokeConstructor(obj), Nothing)
        If TypeOf ret Is IFileSystemSerializer Then ret.Cast(Of IFileSystemSerializer)().BaseDirectory = baseDirectory
        Return ret
    End Function

    ''' <summary>
    ''' A Nothing value, or a type without a serializer, gives Nothing instead of text.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function SerializeTabularValue(t As Type, valor As Object) As String
        If valor Is Nothing Then Return Nothing
        Return t.GetSerializer(valor)?.SerializeTabular
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsIntegerType(t As Type) As Boolean
        Return Maths.IntegerTypes.Contains(t)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsDateType(t As Type) As Boolean
        Return t Is GetType(DateTime)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsUnsignedIntegerType(t As Type) As Boolean
        Return Maths.UnsignedIntegerTypes.Contains(t)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsReal(t As Type) As Boolean
        Return Maths.RealTypes.Contains(t)
    End Function

    ''' <summary>
    ''' Integer types from Maths.IntegerTypes plus Double, Decimal and Single. InvokeConstructor
    ''' relies on it to let any of these reach DoubleSerializer.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function IsNumericType(t As Type) As Boolean
        Dim icon2 As Type() = {GetType(Double), GetType(Decimal), GetType(Single)}
        Return t.IsIntegerType OrElse icon2.Contains(t)
    End Function


    <System.Runtime.CompilerServices.Extension>
    Public Function IsCronoSerializable(t As Type) As Boolean
        Return t.GetSerializerType IsNot Nothing
    End Function

    ''' <summary>
    ''' Determina si el tipo es un ICronoConsulta, IInstruccion, serie de ICronoConsulta o serie de instrucciones.
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsSqlCodeType(t As Type) As Boolean
        ' Or evaluates all four tests. The last two also match collection types such as List(Of
        ' ICronoConsulta).
        Return t.InheritsOrImplements(Of ICronoConsulta) Or
                t.InheritsOrImplements(Of IInstruccion) Or
                t.InheritsOrImplements(Of IEnumerable(Of ICronoConsulta)) Or
                t.InheritsOrImplements(Of IEnumerable(Of IInstruccion))
    End Function

    ''' <summary>
    ''' Activator builds the zeroed value: Integer gives 0, Boolean gives False, and Integer? gives
    ''' Nothing. Reference types give Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function DefaultValue(type As Type) As Object
        If type.IsValueType Then Return Activator.CreateInstance(type)
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks only at public instance constructors, the default of GetConstructors.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function HasArgumentlessConstructor(t As Type) As Boolean
        For Each c As ConstructorInfo In t.GetConstructors
            If c.GetParameters.Count = 0 Then Return True
        Next
        Return False
    End Function

    Private ReadOnly DicDeserializationType As New Concurrent.ConcurrentDictionary(Of Type, Type) 'SerializationType, DeserializationType

    ''' <summary>
    ''' Finds the class to instantiate for an SDL type. Candidates are concrete, non-open classes
    ''' assignable to it that share its SDL name and are not marked NoDeserialize, ordered by
    ''' SerializationPriority. The result is stored per type.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Function DeserializationType(sdl As Type) As Type
        Return DicDeserializationType.GetOrAdd(sdl, Function(sdltype)
                                                       ' Dictionary maps to itself without a search.
                                                       If sdltype Is GetType(Dictionary) Then Return sdltype
                                                       Dim serializerName As String = sdltype.GetAttribute(Of SDL).Name
                                                       Dim tList As List(Of Type) = CurrentDomain.AllTypes.Where(Function(t) t.InheritsOrImplements(sdltype) AndAlso
                                                                                                                              t.SerializationPriority <> SerializationPriorities.NoDeserialize AndAlso
                                                                                                                              t.IsConcreteType AndAlso
                                                                                                                              t.SdlName = serializerName AndAlso
                                                                                                                              Not t.ContainsGenericParameters).OrderBy(Function(t) t.SerializationPriority).ToList
                                                       ' No candidate throws QueryException with the SDL
                                                       ' name.
                                                       If tList.Count = 0 Then Throw New QueryException($"No se ha encontrado el constructor de {sdltype.SdlName.Encorcheta}", Nothing)
                                                       If tList.Count > 1 Then
                                                           ' Only the first two entries are compared: the head
                                                           ' of the ordered list wins unless the runner-up has
                                                           ' the same priority. Example: two candidates at
                                                           ' Normal throw; two with different priorities return
                                                           ' the one with the smaller value.
                                                           If tList.First.SerializationPriority = tList(1).SerializationPriority Then Throw New QueryException($"Existen varias clases de {sdltype.SdlName.Encorcheta} con la misma prioridad de serialización ('{tList.First.ToString}' y '{tList(1).ToString}').", Nothing)
                                                       End If
                                                       Return tList.First
                                                   End Function)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsConcreteType(t As Type)
        ' Classes only; structures, interfaces and abstract classes give False.
        Return t.IsClass And Not t.IsAbstract
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetCategory(t As Type) As String
        ' The attribute is read through the Type overload, so it may come from a base class or an
        ' interface. Without it the result is Nothing. GetDescription below works the same way.
        Dim a As System.ComponentModel.CategoryAttribute = t.GetAttribute(Of System.ComponentModel.CategoryAttribute)
        If a Is Nothing Then Return Nothing
        Return a.Category
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetDescription(t As Type) As String
        Dim a As System.ComponentModel.DescriptionAttribute = t.GetAttribute(Of System.ComponentModel.DescriptionAttribute)
        If a Is Nothing Then Return Nothing
        Return a.Description
    End Function

    ''' <summary>
    ''' Determina el tipo mínimo clase por defecto sobre el que aplica un tipo concreto instanciable.
    ''' </summary>
    ''' <param name="types">Es una serie de tipos entre los que se determina el tipo clase por defecto.</param>
    ''' <returns>Es el mínimo tipo clase por defecto contenido en la secuencia de tipos dada. Nothing si ningún tipo de la secuencia dada es un tipo clase por defecto.</returns>
    ''' <remarks>Para ser un tipo clase por defecto, un tipo ha de tener el atributo DefaultClass.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function [Default](types As IEnumerable(Of Type)) As Type
        ' A Nothing sequence is treated as empty. Two or more DefaultClass types give Nothing, the
        ' same as none.
        Dim withAtt As List(Of Type) = types.EmptyIfNull.Where(Function(t) t.HasNotInheritedAttribute(Of DefaultClassAttribute)).ToList
        If withAtt.Count = 1 Then Return withAtt.Single
        Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsStringOrValueType(t As Type) As Boolean
        If t Is Nothing Then Return False
        If t Is GetType(String) Then Return True
        Return t.IsValueType
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Function DefaultInstance(t As Type) As Object
        ' The instance is built once per type with the parameterless constructor and then shared
        ' by every caller. A type that cannot be built stores Nothing.
        Return DicDefaultInstance.GetOrAdd(t, Function() t.TryInvokeConstructor)
    End Function
    Private ReadOnly DicDefaultInstance As New Collections.Concurrent.ConcurrentDictionary(Of Type, Object)

    <System.Runtime.CompilerServices.Extension>
    Public Function SerializeInOneLine(t As Type) As Boolean
        Return DicSerializeInOneLine.GetOrAdd(t, Function()
                                                     If TypeOf t Is IDataSource Then Return True
                                                     ' The SDL attribute is the one declared on the
                                                     ' serialization type, so a subclass inherits its
                                                     ' ancestor's mode.
                                                     Dim att As SDL = t.SdlAttribute
                                                     Return att IsNot Nothing AndAlso att.SerializationMode = SerializationModes.InOneLine
                                                 End Function)
    End Function
    Private ReadOnly DicSerializeInOneLine As New ConcurrentDic(Of Type, Boolean)

    ''' <summary>
    ''' Compares name with the current SDL name and with every ObsoleteName attribute, so a former
    ''' name still matches.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsSdlNamed(tipo As Type, name As String) As Boolean
        For Each n As String In tipo.SdlAlternativeNames
            If n.EsEquivalente(name) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Sobre la base de cierto tipo, devuelve una serie concreta instanciable de tipos que la heredan.
    ''' </summary>
    ''' <param name="base"></param>
    ''' <returns></returns>
    ''' <remarks>El tipo dado ha de ser anstracto o clase base de todos los tipos devueltos.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ConcreteTypes(base As Type) As IEnumerable(Of Type)
        ' Stored per base type. The list includes base itself when it is a concrete class and is
        ' drawn from the assemblies that ReferencingAssemblies returns for base's assembly.
        Return DicConcretesType.GetOrAdd(base, Function() base.AssignableTypes.Where(Function(t) t.IsConcreteType).ToList)
    End Function
    Private DicConcretesType As ConcurrentDic(Of Type, IEnumerable(Of Type)) = New ConcurrentDic(Of Type, IEnumerable(Of Type))

    <System.Runtime.CompilerServices.Extension>
    Public Function DerivedTypes(base As Type) As IEnumerable(Of Type)
        ' Not cached and evaluated lazily. It excludes base itself but keeps abstract classes and
        ' interfaces.
        Return base.AssignableTypes.Where(Function(t) t IsNot base)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsNormalDatabaseType(base As Type) As Boolean
        ' Value types, including enums and structures, count as plain database types, and so does
        ' String.
        If base.IsValueType Then Return True
        If base Is GetType(String) Then Return True
        If base.IsNullableType Then Return base.UnderlyingSystemType.IsNormalDatabaseType
        Return False
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetEnumerationValues(enumType As Type) As IEnumerable(Of [Enum])
        If enumType.IsEnum Then
            ' Each value is boxed as Enum, in the order [Enum].GetValues returns.
            Return [Enum].GetValues(enumType).Cast(Of Object).Select(Function(v) DirectCast(v, [Enum]))
        Else
            Throw New CronoException($"El tipo '{enumType.ToString}' no es una enumeración")
        End If
    End Function


    <System.Runtime.CompilerServices.Extension>
    Public Function DbSqlServerTypeEquivalent(dataType As Type) As String
        ' Types that are neither plain database types nor entity types become nvarchar(max).
        ' Entity types, and value types not listed below, give the literal UNDEFINED.
        If Not dataType.IsNormalDatabaseType And Not dataType.IsEntityType Then Return "nvarchar(max)"
        If Not dataType.IsNormalDatabaseType Then Return "UNDEFINED"
        If dataType Is GetType(Integer) Then Return "int"
        If dataType Is GetType(Long) Then Return "bigint"
        If dataType Is GetType(String) Then Return "nvarchar(100)"
        If dataType Is GetType(DateTime) Then Return "datetime"
        If dataType Is GetType(Boolean) Then Return "bit"
        If dataType Is GetType(Double) Then Return "float"
        If dataType.IsEnum Then
            ' Enums are stored as code text, and the column is as wide as the longest
            ' CodeAttribute. Example: codes of length 3 and 12 give nvarchar(12). When no value
            ' has a code, Max yields Nothing and the width is 20.
            Dim len As Integer? = dataType.GetEnumerationValues.Max(Function(v) v.CodeAttribute?.Length)
            If Not len.HasValue Then len = 20
            Return $"nvarchar({len})"
        End If
        Return "UNDEFINED"
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsEnumEntityType(t As Type) As Boolean
        Return t.GetAttribute(Of TableNameAttribute) IsNot Nothing AndAlso t.IsEnum
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function IsEntityType(t As Type) As Boolean
        Dim tname As TableNameAttribute = t.GetAttribute(Of TableNameAttribute)
        ' Requires IEntity among the implemented interfaces and a TableName attribute. The Type
        ' overload of GetAttribute may find that attribute on a base class or an interface.
        If t.GetInterfaces.Where(Function(i) i Is GetType(IEntity)).SingleOrDefault IsNot Nothing And tname IsNot Nothing Then Return True
        Return False
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function HasTableNameAttribute(t As Type) As Boolean
        Return t.HasAttribute(Of TableNameAttribute)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function DbFilter(entityType As Type, ParamArray pk As Object()) As String
        Return DB.FilterOf(entityType, pk)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function TypesWithAttribute(attType As Type) As IEnumerable(Of Type)
        ' Inherits excludes the type itself, so Attribute itself is rejected. The scan covers
        ' every type of the assemblies that reference attType's assembly and looks for a directly
        ' declared instance.
        If Not attType.Inherits(Of Attribute) Then Throw New CronoException("No es un tipo Attribute.")
        Return attType.AccesibleTypes.Where(Function(t) t.GetNotInheritedAttributeOf(attType) IsNot Nothing)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function CommonName(t As Type) As String
        ' Without an SDL name, the last dotted segment of the type name is used in lower case; for
        ' example, Sales.Customer gives customer.
        If Not t.SdlName.IsNullOrEmpty Then Return t.SdlName
        Return t.ToString.Split(".").Last.ToLower
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function SdlAlternativeNames(tipo As Type) As IEnumerable(Of String)
        ' The current SDL name comes first, then each ObsoleteName attribute. A type without SDL
        ' yields only obsolete names.
        If tipo.HasSdl Then Yield tipo.SdlName
        For Each att As ObsoleteNameAttribute In tipo.GetCustomAttributes(Of ObsoleteNameAttribute)()
            Yield att.Name
        Next
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function AccesibleTypes(base As Type) As IEnumerable(Of Type)
        ' Nothing here filters by base, so any two types from the same assembly produce the same
        ' sequence. It is enumerated lazily on each use.
        For Each a As Assembly In base.Assembly.ReferencingAssemblies
            For Each t As Type In a.AllTypes
                Yield t
            Next
        Next
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function AssignableTypes(base As Type) As IEnumerable(Of Type)
        For Each t As Type In base.AccesibleTypes()
            If base.IsAssignableFrom(t) Then Yield t
        Next
    End Function

    ''' <summary>
    ''' Excludes t. For a class the sequence ends with Object; an interface yields nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function BaseTypes(t As Type) As IEnumerable(Of Type)
        Do While t.BaseType IsNot Nothing
            Yield t.BaseType
            t = t.BaseType
        Loop
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Iterator Function FindConstructions(argument As Type, constructionDefinition As Type) As IEnumerable(Of Type)
        ' Yields each concrete class among CurrentDomain.AllClasses that has
        ' constructionDefinition constructed over exactly argument. Base classes are checked, or
        ' implemented interfaces when the definition is an interface. Example: a class deriving
        ' from Base(Of Integer) is found for Integer but not for Object.
        For Each definition As Type In CurrentDomain.AllClasses
            If definition.IsConcreteType Then
                Dim ancestors As IEnumerable(Of Type) = If(constructionDefinition.IsInterface, definition.GetInterfaces, definition.BaseTypes)
                For Each baseType As Type In ancestors
                    If baseType.IsSpecificTypeOf(constructionDefinition) AndAlso baseType.GetGenericArguments.Count = 1 AndAlso baseType.SpecificArgumentType Is argument Then Yield definition
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Determina los tipos de las interfaces implementadas por un tipo. Todos estos tipos serán interfaces.
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    ''' <remarks>None</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function GetImmediateInterfaces(ByVal t As Type) As IEnumerable(Of Type)
        ' String and value types yield nothing, which keeps their InheritorsSequence to the type
        ' and its base classes.
        If t Is GetType(String) Or t.IsValueType Then Exit Function
        For Each i As Type In t.GetInterfaces.OrderBy(Function(x) x.SerializationPriority).ThenByDescending(Function(x) x.GetInterfaces.Count).ThenBy(Function(x) x.Name).ToList 'ordenar la interfaz base por el numero de interfaces de las hijas
            ' An interface already present on the base class is left to that level of
            ' InheritorsSequence. Each interface therefore appears at the most basic class that
            ' implements it.
            If t.BaseType IsNot Nothing AndAlso t.BaseType.GetInterfaces.Contains(i) Then Continue For
            Yield i
        Next
    End Function

    ''' <summary>A class of the .NET libraries (System.*), not of the program.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsNetClass(t As Type) As Boolean
        ' A type without a namespace gives False, as do structures and interfaces.
        Return t.IsClass AndAlso t.Namespace IsNot Nothing AndAlso (t.Namespace = "System" OrElse t.Namespace.StartsWith("System."))
    End Function

    ''' <summary>Runs the constructor (with the argument when it takes one), the constructor's own exception surfacing.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InvokeConstructor(c As ConstructorInfo, Optional arg As Object = Nothing) As Object
        Try
            ' For a parameterless constructor, arg is ignored.
            If c.GetParameters.Length = 0 Then Return c.Invoke(Array.Empty(Of Object))
            Return c.Invoke({arg})
        Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
            ' Rethrows the constructor's own exception with its original stack trace.
            ' ExceptionDispatchInfo.Throw always throws, so the bare Throw after it is not
            ' reached.
            System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Throw
        End Try
    End Function

    ''' <summary>A new instance of the property's type (its concrete class for an interface).</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function InvokeConstructor(p As PropertyInfo) As Object
        ' Uses the parameterless constructor, so exceptions arrive wrapped in
        ' TargetInvocationException.
        Return p.PropertyType.ConcreteType.InvokeConstructor
    End Function

    ' HasAttribute/GetAttribute of an Assembly stand here (moved from ExtensionesDeAssembly) beside the Type and
    ' MemberInfo ones: an unqualified GetAttribute(Of T)(x) found in two modules was ambiguous.
    <System.Runtime.CompilerServices.Extension()>
    Public Function HasAttribute(Of T As Attribute)(assembly As Assembly) As Boolean
        ' False whenever GetAttribute below returns Nothing, including when reading the attributes
        ' failed.
        Return assembly.GetAttribute(Of T)() IsNot Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAttribute(Of T As Attribute)(assembly As Assembly) As T
        ' Any exception from CustomAttribute gives Nothing instead of propagating.
        Try
            Return assembly.CustomAttribute(Of T)()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ' Create(Of T)(value) and the caller form stand here (moved from ExtensionesDeObject_Sql) beside Create(type, arg):
    ' an unqualified Create found in two modules was ambiguous.
    ''' <summary>Create(type, arg) written inside a class (Visual Basic binds it to Me.Create): ExtensionesDeType.Create.</summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Create(Of TCaller)(caller As TCaller, type As Type, arg As Object) As Object
        Return ExtensionesDeType.Create(type, arg)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Create(Of T)(value As Object) As T
        ' Typed shortcut for CreateFrom with no base directory. The Object result is converted to
        ' T on return, so a result of an incompatible type raises InvalidCastException.
        Return ExtensionesDeType.CreateFrom(GetType(T), value, Nothing)
    End Function

End Module
