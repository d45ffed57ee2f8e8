Imports System.Runtime.CompilerServices

Partial Public Module ExtensionesDeObject_Sql

    ''' <summary>
    ''' SydadexSerialize(value) written inside a class: Visual Basic binds it to Me.SydadexSerialize (and indexes the
    ''' caller's own text with the value), so this form takes the caller first and serializes the value, as
    ''' CronoSerialize(Of TCaller) does.
    ''' </summary>
    <Extension()>
    Function SydadexSerialize(Of TCaller)(caller As TCaller, valor As Object) As String
        Return CronoSerialize(valor)
    End Function

End Module
