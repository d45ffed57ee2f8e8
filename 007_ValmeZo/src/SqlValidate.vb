' Carries the options for validating RenreVo text and its outcome; IsValid depends only on
' Exception being Nothing, whatever Sql or Message hold.
Imports Sydadex.Sql

Public Class RenreVoValidationOptions
    Public Property EngineContext As EngineContext
    Property NameOfCreate As String
    Property SentenceType As RenreVoValidationType
End Class

Public Class RenreVoValidationResult
    Public Property Sql As String
    Public Property Exception As Exception
    Public Property Message As String
    Public ReadOnly Property IsValid As Boolean
        Get
            Return (Me.Exception Is Nothing)
        End Get
    End Property
End Class
