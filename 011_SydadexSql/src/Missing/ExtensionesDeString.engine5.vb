Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeString

    ''' <summary>
    ''' The object of type T that the SDL text describes, its relative paths read from baseDirectory (the folder of
    ''' the file it comes from) and the context of the engine given to the parse.
    ''' </summary>
    <Extension> Public Function SydadexDeserialize(Of T)(text As String, baseDirectory As GenericPathString, context As ISharedContext) As T
        Return text.CronoDeserialize(Of T)(Nothing, New Config With {.BaseDirectory = baseDirectory, .Context = context})
    End Function

End Module
