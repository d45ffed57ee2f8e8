''' <summary>
''' Holds a start and end angle in degrees, with shared presets for common dial shapes. Ends are not
''' kept within 0 to 360: a preset may end past 360 or start below zero.
''' </summary>
<Sql.SDL("ANGULO")>
Public Class AngulosVelocimetro
    Public Shared ReadOnly AngulosCuartoIzquierda As New AngulosVelocimetro(180, 270)
    Public Shared ReadOnly AngulosCuartoDerecha As New AngulosVelocimetro(270, 360)
    Public Shared ReadOnly AngulosSemicircular As New AngulosVelocimetro(180, 360)
    ''' <summary>
    ''' Spans 405 - 135 = 270 degrees.
    ''' </summary>
    Public Shared ReadOnly AngulosCoche As New AngulosVelocimetro(135, 405)
    ''' <summary>
    ''' Spans 60 - (-240) = 300 degrees.
    ''' </summary>
    Public Shared ReadOnly AngulosCircular As New AngulosVelocimetro(-240, 60)

    Public Property AnguloInicio As Integer
    Public Property AnguloFin As Integer

    Public Sub New()

    End Sub

    Public Sub New(ini As Integer, fin As Integer)
        AnguloInicio = ini
        AnguloFin = fin
    End Sub
End Class
