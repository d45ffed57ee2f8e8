''' <summary>
''' Carries a user-facing message with its type, its cancel and No options and an optional
''' exception. Constructors chain to the four-argument one, which adds a final point when it is
''' missing; the shorter forms default to not cancelable with No shown. The exception forms use the
''' Error type and, when a text is also given, append the exception's effective message after a
''' blank line. AdditionalInformation falls back to the exception's additional info when unset.
''' FullMessage appends, in order, the text, the underlined exception type with its full stack
''' trace, the additional information under a heading, and system info when an exception exists and
''' Statics.OperatingSystem is set.
''' </summary>
Public Class Message

    Public Property MessageType As MessageType
    Public Property glm As String
    Public Property EsCancelable As Boolean
    Public Property MostrarNo As Boolean
    Public Property Excepcion As Exception
    Public Property AdditionalInformation As String
        Get
            Return If(_AdditionalInformation, Excepcion?.AdditionalInfo)
        End Get
        Set(value As String)
            _AdditionalInformation = value
        End Set
    End Property
    Private _AdditionalInformation As String

    Public Sub New(msg As String, tipoMensaje As MessageType, esCancelable As Boolean, mostrarNo As Boolean)
        Me.MessageType = tipoMensaje
        Me.EsCancelable = esCancelable
        Me.MostrarNo = mostrarNo
        Me.glm = msg.AddFinalPointIfMissing
    End Sub
    Public Sub New(msg As String, tipoMensaje As MessageType, esCancelable As Boolean)
        Me.New(msg, tipoMensaje, esCancelable, True)
    End Sub

    Public Sub New(msg As String, tipoMensaje As MessageType)
        Me.New(msg, tipoMensaje, False)
    End Sub

    Public Sub New(msg As String, ex As Exception)
        Me.New(msg & vbCrLf & vbCrLf & ex?.EfectiveMessage, MessageType.Error)
        Me.Excepcion = ex
    End Sub

    Public Sub New(ex As Exception)
        Me.New(ex.EfectiveMessage, MessageType.Error)
        Me.Excepcion = ex
    End Sub

    Public Function FullMessage() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine(Me.glm)
        If Me.Excepcion IsNot Nothing Then
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine(Me.Excepcion.GetType.ToString.Underlined)
            sb.AppendLine(Me.Excepcion.FullStackTrace)
        End If
        If Not Me.AdditionalInformation.IsNullOrEmpty Then
            sb.AppendLine()
            sb.AppendLine("ADDITIONAL INFORMATION".Underlined.AddCrLf)
            sb.AppendLine(Me.AdditionalInformation)
        End If
        If Me.Excepcion IsNot Nothing AndAlso Statics.OperatingSystem IsNot Nothing Then
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine(Statics.OperatingSystem.SystemInfo)
        End If
        Return sb.ToString
    End Function

End Class
