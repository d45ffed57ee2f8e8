Imports System.Text
Imports Sydadex.Sql

Public Enum EventType
    ' Acciones generales. ValorEntero=1
    GeneralAction
    ' Errores inesperados. ValorEntero=64
    UnexpectedError
End Enum

''' <summary>
''' Objeto para guardar un evento sucedido en el service
''' </summary>
''' <remarks>
''' Esta clase debería desaparecer y sustituirse por Sql.Evento
''' </remarks>
Public Class Evento
    Implements ICloneable

    ' Fecha y hora del evento
    Property Fecha As Date
    ' Tipo del evento registrado
    Property Tipo As EventType
    ' Fuente del evento
    Property Fuente As String
    ' Código único de evento
    Property Codigo As UInt32
    ' Descripción del evento
    Property Descripcion As String
    ' Tiempo de duración del evento, en milisegundos
    Property Duracion As TimeSpan = TimeSpan.Zero
    ' Path al fichero de li thread que produjo el evento
    Property Thread As String

    ''' <summary>
    ''' Needed by Clone, which sets the properties afterwards.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Constructor de un registro de evento
    ''' </summary>
    ''' <param name="d">Fecha y hora del evento</param>
    ''' <param name="t">Tipo del evento registrado</param>
    ''' <param name="s">Fuente del evento</param>
    ''' <param name="c">Código único de evento</param>
    ''' <param name="p">Descripción del evento</param>
    ''' <param name="log">fichero de la hebra, proceso o thread que produjo el evento</param>
    Sub New(ByVal d As Date, ByVal t As EventType, ByVal s As String, ByVal c As Integer, ByVal p As String, ByVal log As String)
        Fecha = d
        Tipo = t
        ' The Integer code becomes a UInt32, so a negative code raises an overflow error under
        ' default checking.
        Codigo = c
        Fuente = s
        Descripcion = p
        Thread = log
    End Sub

    Public Overrides Function ToString() As String
        ' The bracketed value is Fecha minus today's date (its time of day), shown without sign or
        ' days: an event at 00:01:30 shows 00:01:30.00.
        Dim result As StringBuilder = New StringBuilder(String.Format("{0} [{1}] {2} - {3}: {4}", Fecha.RoundToSeconds.ToString("dd/MM/yyyy HH:mm:ss.fff"), (Fecha - Date.Now.Date).ToString("hh\:mm\:ss\.ff"), Tipo.ToString().ToUpperInvariant(), Fuente.ToUpperInvariant(), Descripcion))
        ' Every backslash in the text, including any path in Descripcion, is doubled.
        Return result.ToString().Replace("\", "\\")
    End Function

    ''' <summary>
    ''' Copies every property, including Duracion, which the full constructor leaves at zero.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim result As New Evento
        result.Fecha = Fecha
        result.Tipo = Tipo
        result.Codigo = Codigo
        result.Fuente = Fuente
        result.Descripcion = Descripcion
        result.Duracion = Duracion
        result.Thread = Thread
        Return result
    End Function

End Class
