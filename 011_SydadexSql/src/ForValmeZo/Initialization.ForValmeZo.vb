Imports System.IO
Imports System.Runtime.CompilerServices

Partial Public Class InitializationOptions
    ''' <summary>The object initializes itself on the calling thread only (no parallel loads).</summary>
    Public Property AvoidMultiThread As Boolean
End Class

Public Module ExtensionesDeIInitialize

    ''' <summary>Initializes the object with no options (callers that have none to give).</summary>
    <Extension> Public Sub Initialize(item As IInitialize)
        item.Initialize(Nothing)
    End Sub

    ''' <summary>Reads the SDL text of the file as an object of type T; IInitialize objects built on the way get the options.</summary>
    <Extension> Public Function SydadexDeserialize(Of T)(file As FileInfo, options As InitializationOptions) As T
        Return file.ReadAllText.CronoDeserialize(Of T)(Nothing, New Config With {.InitializationOptions = options})
    End Function

End Module
