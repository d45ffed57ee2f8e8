''' <summary>
''' Base exception of the library. ShowInnerExceptionMessage becomes true only when an inner
''' exception exists and the caller asks for it. The constructor that takes only an inner exception
''' passes a Nothing message, so the base Exception supplies its default text. Message returns the
''' base text unchanged, and AdditionalInfo is Nothing unless a subclass overrides it.
''' </summary>
Public Class SydadexException
    Inherits Exception
    Public Property ShowInnerExceptionMessage As Boolean
    Public Sub New(message As String, innerException As Exception, Optional showInnerExceptionMessage As Boolean = False)
        MyBase.New(message, innerException)
        Me.ShowInnerExceptionMessage = innerException IsNot Nothing And showInnerExceptionMessage
    End Sub

    Public Sub New()
        MyBase.new()
    End Sub

    Public Sub New(message As String)
        MyBase.new(message)
    End Sub

    Public Sub New(innerException As Exception, Optional showInnerExceptionMessage As Boolean = False)
        Me.New(Nothing, innerException, showInnerExceptionMessage)
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return MyBase.Message
        End Get
    End Property

    Public Overridable ReadOnly Property AdditionalInfo As String
        Get
            Return Nothing
        End Get
    End Property

End Class
