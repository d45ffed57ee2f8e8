' Maps the four main HTTP verbs to a fixed rank and a method-name prefix, and sends any other verb
' to a catch-all value.
Imports System.Runtime.CompilerServices
Imports System.Net.Http

Public Module ExtensionesDeHttpMethod
    ''' <summary>
    ''' The ranks run Get 1, Post 2, Put 3, Delete 4, and any other method, such as Patch, gets 5.
    ''' </summary>
    <Extension>
    Public Function OrderPosition(method As HttpMethod) As Integer
        If method = HttpMethod.Get Then
            Return 1
        ElseIf method = HttpMethod.Post Then
            Return 2
        ElseIf method = HttpMethod.Put Then
            Return 3
        ElseIf method = HttpMethod.Delete Then
            Return 4
        Else
            Return 5
        End If
    End Function

    ''' <summary>
    ''' Post maps to "Insert" and Put to "Update", not to the verb names.
    ''' </summary>
    <Extension>
    Public Function MethodNamePrefix(method As HttpMethod) As String
        If method = HttpMethod.Get Then
            Return "Get"
        ElseIf method = HttpMethod.Post Then
            Return "Insert"
        ElseIf method = HttpMethod.Put Then
            Return "Update"
        ElseIf method = HttpMethod.Delete Then
            Return "Delete"
        Else
            Return "Unknown"
        End If
    End Function

End Module
