' Holds the outcome of an operation as a message, an optional exception and a MessageStyle, and
' the generic subclass adds a data payload. Success is judged by style alone.
Imports Sydadex.Sql

Public Class ExecutionResult

    Public Property Message As String
    Public Property Exception As Exception
    Public Property Style As MessageStyle

    Public Sub New()
    End Sub

    ''' <summary>A failure told by its message alone (the Error style, as the exception forms).</summary>
    Public Sub New(message As String)
        Me.Message = message
        Me.Style = Sydadex.Sql.MessageStyle.Error
    End Sub

    Public Sub New(message As String, ex As Exception)

        Me.Message = message
        Me.Exception = ex
        Me.Style = Sydadex.Sql.MessageStyle.Error
    End Sub

    ''' <summary>
    ''' Message is Nothing when ex is Nothing.
    ''' </summary>
    Public Sub New(ex As Exception)

        Me.Exception = ex
        Me.Message = ex?.Message
        Me.Style = Sydadex.Sql.MessageStyle.Error
    End Sub

    Public Sub New(message As String, resultType As MessageStyle)

        Me.Message = message
        Me.Style = resultType
    End Sub

    Public Sub New(isValidResult As RenreVoValidationResult)

        Me.Message = isValidResult.Message
        Me.Exception = isValidResult.Exception
        ' A valid validation result becomes Information and any other becomes Error, keeping its
        ' message and exception either way.
        Me.Style = If(isValidResult.IsValid, Sydadex.Sql.MessageStyle.Information, Sydadex.Sql.MessageStyle.Error)
    End Sub

    Public Function IsCorrect() As Boolean

        ' Any style other than Information counts as not correct, including styles given to the
        ' (message, resultType) constructor.
        Return Me.Style = Sydadex.Sql.MessageStyle.Information
    End Function
End Class

Public Class ExecutionResult(Of T)
    Inherits ExecutionResult

    Public Property Data As T
    Public Sub New(msg As String, data As T)

        ' Success form: the payload is set and the style is Information, so IsCorrect returns
        ' True.
        MyBase.New(msg, MessageStyle.Information)
        Me.Data = data
    End Sub

    Public Sub New(msg As String, ex As Exception)

        ' Failure form: Error style, with Data left at its default value.
        MyBase.New(msg, ex)
    End Sub
End Class
