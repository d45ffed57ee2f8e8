' Reflection helpers for methods and types. They detect Task-returning methods, call methods with
' zero, one or many arguments, and unwrap return types. SyncReturnType unwraps generic task types
' to their result type, and BasicReturnType builds on it by also unwrapping enumerables and
' dropping types that carry no business entity.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks
Imports System.Net.Http

Public Module ExtensionesDeMethodInfo

    <Extension>
    Public Function IsTaskType(returnType As Type) As Boolean
        ' Task, Task(Of T) and ValueTask(Of T) count as task types; non-generic ValueTask does
        ' not.
        Return returnType Is GetType(Task) OrElse
               (returnType.IsGenericType AndAlso returnType.GetGenericTypeDefinition Is GetType(Task(Of))) OrElse
               (returnType.IsGenericType AndAlso returnType.GetGenericTypeDefinition Is GetType(ValueTask(Of)))
    End Function

    <Extension()>
    Public Function IsAsync(method As MethodInfo) As Boolean
        Return method.ReturnType.IsTaskType
    End Function

    <Extension()>
    Public Function Invoke(method As MethodInfo, obj As Object) As Object
        ' Passing Nothing as the argument array calls a parameterless method.
        Return method.Invoke(obj, Nothing)
    End Function

    <Extension()>
    Public Function Invoke(method As MethodInfo, obj As Object, singleParameter As Object) As Object
        Return method.Invoke(obj, {singleParameter})
    End Function

    <Extension()>
    Public Sub InvokeStatic(method As MethodInfo, Optional ByVal parameters() As Object = Nothing)
        method.Invoke(Nothing, parameters)
    End Sub

    <Extension()>
    Public Sub InvokeStatic(method As MethodInfo, singleParameter As Object)
        method.Invoke(Nothing, {singleParameter})
    End Sub

    <Extension()>
    Public Function InvokeStaticFunction(Of t)(method As MethodInfo, ParamArray parameters() As Object) As t
        ' The raw result of the static call is converted to t with CType.
        Return CType(method.Invoke(Nothing, parameters), t)
    End Function

    <Extension()>
    Public Function DescriptionAttribute(method As MethodInfo) As String
        Return method.GetAttribute(Of DescriptionAttribute).Description
    End Function

    <Extension()>
    Public Function GetSingleMethodByName(type As Type, name As String) As MethodInfo
        ' Single throws when no method or more than one method matches the name, so overloaded
        ' names fail here.
        Return type.GetMethods.Where(Function(m As MethodInfo) m.Name.EsEquivalente(name)).Single
    End Function

    <Extension()>
    Public Function SingleParameterType(method As MethodInfo) As Type
        ' Gives Nothing when the method takes no parameters or more than one.
        If method.GetParameters.Count = 1 Then Return method.GetParameters.Single.ParameterType
        Return Nothing
    End Function

    <Extension()>
    Public Function AuthorizationMode(a As Assembly) As AuthorizationMode
        ' An assembly without the attribute gets AuthorizationMode.None.
        If Not a.HasAttribute(Of DefaultAuthorizationAttribute) Then Return AuthorizationMode.None
        Return a.CustomAttribute(Of DefaultAuthorizationAttribute).Mode
    End Function

    '''<summary>Tipo del resutlado de la función síncrona sin tener en cuenta que sea asíncrona que devuelve tareas</summary>
    <Extension>
    Public Function SyncReturnType(mi As MethodInfo) As Type

        ' Plain Task has no result and gives Nothing. Task(Of Integer) gives Integer, and any
        ' other type is returned as is.
        If mi.ReturnType Is GetType(Task) Then Return Nothing
        If mi.ReturnType.IsTaskType Then Return mi.ReturnType.GenericArgumentType()
        Return mi.ReturnType

    End Function

    ''' <summary>Tipo devuelto por un método sin tener en cuenta que sea cualquier tipo de task o empty task</summary>
    ''' <remarks>Maneja que no dimos como método asíncrono los que devuelven Task y TaskVoid</remarks>
    <Extension>
    Public Function BasicReturnType(mi As MethodInfo) As Type
        Dim reflectedType As Type = mi.SyncReturnType()

        If reflectedType Is Nothing Then Return Nothing
        ' For a synchronous IEnumerable(Of Customer) return type, the element type Customer is
        ' used.
        If reflectedType.IsGenericEnumerableType Then reflectedType = mi.ReturnType.GenericArgumentType
        ' ObjectDictionary, HttpResponseMessage and String all give Nothing, as a plain Task does
        ' above.
        If reflectedType Is GetType(ObjectDictionary) Then Return Nothing
        If reflectedType Is GetType(HttpResponseMessage) Then Return Nothing
        If reflectedType Is GetType(String) Then Return Nothing
        Return reflectedType
    End Function

End Module
