Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeObject_Sql

    ''' <summary>
    ''' x.IfIsNull(Of T)(other): the value as a T, or the other when it is Nothing (the receiver and the other are
    ''' Object, so only a call that names T takes this form).
    ''' </summary>
    <Extension()>
    Function IfIsNull(Of T)(obj As Object, obj2 As Object) As T
        Return If(obj Is Nothing, obj2, CType(obj, T))
    End Function

End Module
