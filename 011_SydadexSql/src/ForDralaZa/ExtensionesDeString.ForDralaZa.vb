Imports System.Runtime.CompilerServices

Public Module ExtensionesDeStringLength

    ''' <summary>
    ''' The first characters of the text up to a length that may be unset: a column's MaxLength (PropertyInfo.MaxLength)
    ''' is Nothing when it has no limit, and then the whole text stays (CronodoroCommit cuts its message so).
    ''' </summary>
    <Extension> Public Function Left(s As String, length As Integer?) As String
        If length Is Nothing Then Return s
        Return s.Left(length.Value)
    End Function

End Module

Public Module ExtensionesDeObjectNotIn

    ''' <summary>True when the item is none of the values given (the form of IsIn(item, ParamArray items)).</summary>
    <Extension> Public Function NotIn(Of T)(item As T, ParamArray items As T()) As Boolean
        Return Not item.IsIn(items)
    End Function

End Module

Public Module ExtensionesDePropertyInfoSerialize

    ''' <summary>
    ''' Whether a property's value is written, by the rules of the SDL serializer: Nothing never; an empty text or list not
    ''' under DontSerializeEmpty; the default value (of a new instance of its type) not under DontSerializeDefaultValue
    ''' (DralaZa's JsonConverter writes objects so).
    ''' </summary>
    <Extension> Public Function MustSerializeValue(p As Reflection.PropertyInfo, value As Object) As Boolean
        If value Is Nothing Then Return False
        If p.HasAttribute(Of DontSerializeEmpty) Then
            If TypeOf value Is String AndAlso CStr(value).Length = 0 Then Return False
            If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String AndAlso Not CType(value, IEnumerable).Cast(Of Object).Any Then Return False
        End If
        If p.HasAttribute(Of DontSerializeDefaultValue) OrElse p.DeclaringType.HasAttribute(Of DontSerializeDefaultProperties) Then
            If SydadexConvert.IsEqual(value, p.DefaultValueOf(p.DeclaringType.DefaultInstance)) Then Return False
        End If
        Return True
    End Function

End Module

Public Module ExtensionesDeStringType

    ''' <summary>
    ''' The type a name written by Type.CommonName stands for: the SDL type of that name, else the type (of the base library
    ''' or of the loaded program) whose lowercased last name segment it is ("string", "int32", "selectstm"); Nothing when none.
    ''' </summary>
    <Extension> Public Function StringToType(name As String) As Type
        If String.IsNullOrWhiteSpace(name) Then Return Nothing
        Dim sdl = name.DeserializationSdlType
        If sdl IsNot Nothing Then Return sdl
        Dim named = Function(t As Type) t.ToString.Split(".").Last.Equals(name, StringComparison.OrdinalIgnoreCase)
        Return If(GetType(Object).Assembly.GetExportedTypes.FirstOrDefault(Function(t) t.Namespace = "System" AndAlso named(t)),
                  CurrentDomain.AllTypes.FirstOrDefault(named))
    End Function

End Module
