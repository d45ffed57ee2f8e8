Imports Microsoft.AspNetCore.Http

Public Module ExtensionesDeHttpContext

    ''' <summary>The request's feature of that type (as the authentication sets the user), or Nothing.</summary>
    <Runtime.CompilerServices.Extension>
    Public Function [Get](Of T)(context As HttpContext) As T
        Return context.Features.Get(Of T)()
    End Function

End Module
