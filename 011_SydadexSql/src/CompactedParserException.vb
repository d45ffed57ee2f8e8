''' <summary>
''' Parser error tied to a line number. Its Message is prefixed with that line. When the inner
''' exception is a SyntaxErrorException, its bare ErrorMessage replaces this exception's own text,
''' so its "Line n:" prefix is not repeated.
''' </summary>
Public Class CompactedParserException
    Inherits SydadexException

    Friend ReadOnly LineNumber As Integer

    Public Sub New(msg As String, lineNumber As Integer, Optional ex As Exception = Nothing)
        MyBase.New(msg, ex)
        Me.LineNumber = lineNumber
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Dim msg = MyBase.Message

            If TypeOf Me.InnerException Is SyntaxErrorException Then
                msg = Me.InnerException.Cast(Of SyntaxErrorException)().ErrorMessage
            End If

            Return $"Error en línea {Me.LineNumber}: {msg}"
        End Get
    End Property
End Class
