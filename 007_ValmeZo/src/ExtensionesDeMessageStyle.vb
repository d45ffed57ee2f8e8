' Maps a message style to its 16-pixel icon, and any style not listed falls back to Information.
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeMessageStyle

    <Extension()> _
    Public Function Image(style As MessageStyle) As Images16
        Select Case style
            Case MessageStyle.Ok : Return Images16.Check
            Case MessageStyle.Error : Return Images16.Delete
            Case MessageStyle.Warning : Return Images16.Warning
            Case Else : Return Images16.Information
        End Select
    End Function

End Module
