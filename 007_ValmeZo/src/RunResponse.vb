''' <summary>
''' Run result from the Assistants API plus the messages derived from it; fields the API omits stay
''' Nothing.
''' </summary>
Public Class RunResponse

    ' --- Identificadores y metadatos del run
    Public Property Id As String                  ' ID del run (ej: "run_xxx")
    Public Property Status As String              ' Estado del run (queued, in_progress, requires_action, completed, failed, cancelled, expired)
    Public Property Assistant_id As String        ' ID del asistente usado en este run
    Public Property Created_at As Long?           ' Timestamp UNIX cuando se creó el run
    Public Property Expires_at As Long?           ' Timestamp UNIX cuando expira (si aplica)
    Public Property Started_at As Long?           ' Timestamp UNIX cuando se ejecutó
    Public Property Completed_at As Long?         ' Timestamp UNIX cuando se completó

    ' --- Modelo y uso de tokens (si es run textual normal, no en streaming)
    Public Property Model As String               ' Modelo utilizado (ej: "gpt-4-0125-preview")
    Public Property Usage As ResponseUsage        ' Uso de tokens, si la API lo devuelve

    ' --- Mensaje principal devuelto por el asistente
    Public Property Message As AssistantMessage   ' Primer mensaje del asistente (estructura completa con 'content')

    ''' <summary>
    ''' Filled only by GetResponse when the request asks for processing.
    ''' </summary>
    Public Property ChatMessages As IEnumerable(Of AIMessage)

    ' --- Precaso de error (si status == "failed" o "requires_action")
    Public Property Last_error As AssistantError  ' Si el run falla, aquí se muestra el error

    ' --- Duración del run en segundos (si disponible)
    Public ReadOnly Property Duration As Integer?
        Get
            ' Stays Nothing until both timestamps are present, so it is unset before the run
            ' completes.
            If Created_at Is Nothing OrElse Completed_at Is Nothing Then
                Return Nothing
            End If
            ' Difference in Unix seconds, measured from creation and not from start. For example,
            ' created 1000 and completed 1042 give 42.
            Return CInt(Completed_at.Value - Created_at.Value)
        End Get
    End Property

    ' --- Texto crudo de la primera respuesta del asistente (más práctico para frontend)
    Public ReadOnly Property RawMessage As String
        Get
            ' Only the first content part is read. Nothing comes back if there is no message, no
            ' content, or that part has no text.
            Return Message?.Content?.FirstOrDefault()?.text?.Value
        End Get
    End Property

End Class

Public Class ResponseUsage

    Public Property Prompt_Tokens As Integer
    Public Property Completion_Tokens As Integer
    Public Property Total_Tokens As Integer

End Class

Public Class AssistantMessage

    Public Property Id As String
    Public Property Role As String                                 ' Siempre "assistant"
    Public Property Created_at As Long
    Public Property Content As List(Of AssistantContent)

End Class

Public Class AssistantContent

    Public Property type As String               ' Siempre "text"
    Public Property text As AssistantText

End Class

Public Class AssistantError

    Public Property Code As String
    Public Property Message As AssistantText

End Class

Public Class AssistantText

    Public Property Value As String             ' <<< Aquí está el texto útil real

End Class

Public Class AssistantMessageList
    Public Property Data As List(Of AssistantMessage)               ' Lista de mensajes (generalmente 1 o varios si hay historial)
End Class
