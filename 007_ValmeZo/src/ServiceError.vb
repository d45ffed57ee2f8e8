' Error payload serialized with camelCase JSON names, filled from an exception's message, type
' name and full message.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<JsonNamingCamelCasePolicy>
Public Class ServiceError

  Public Property Type As String
  Public Property Message As String
  Public Property ExceptionType As String
  Public Property ExceptionMessage As String
  Public Property StackTrace As String

  ''' <summary>
  ''' A ChatException reports its inner exception's type and details, but keeps its own message and
  ''' drops the stack trace.
  ''' </summary>
  Sub New(ex As ChatException)
    Me.New(ex.InnerException)
    Message = ex.MessageAndName()
    StackTrace = Nothing
  End Sub

  Sub New(ex As Exception)
    Type = "error"
    Me.Message = ex.MessageAndName()
    ExceptionMessage = ex.Message
    ExceptionType = ex.ExceptionName()
    StackTrace = ex.FullMessage()
  End Sub

End Class
