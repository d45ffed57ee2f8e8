''' <summary>
''' Maps a Boolean to one of two emoji, each built from hex text.
''' </summary>
Public Module ExtensionesDeBoolean
    <System.Runtime.CompilerServices.Extension>
    Public Function ToEmoji(value As Boolean) As String
        If value Then
            Return "E29C85".ToEmoji
        Else
            Return "E29D8C".ToEmoji
        End If
    End Function
End Module
