' Access error whose message lives in the subclass field, set through the constructor or
' SetMessage; the parameterless constructor leaves it Nothing.
Imports Sydadex.Sql

Public Class UserAccessException : Inherits SydadexException

    Private _Message As String
    Public Sub SetMessage(message As String)
        _Message = message
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            ' Replaces the base message entirely, including when the field is Nothing.
            Return _Message
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        _Message = message
    End Sub

End Class
