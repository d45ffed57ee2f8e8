' Holds a start and end angle pair for a speedometer-style gauge, with shared ready-made ranges;
' the parameterless constructor leaves both angles at zero so they can be set property by
' property.
Imports RenreVo

<Sql.SDL("ANGULO")>
Public Class AngulosVelocimetro
    Public Sub New()
    End Sub

    Public Sub New(ini As Integer, fin As Integer)
        AnguloInicio = ini
        AnguloFin = fin

    End Sub

    Public Shared ReadOnly AngulosCuartoIzquierda As AngulosVelocimetro = New AngulosVelocimetro(180, 270)
    Public Shared ReadOnly AngulosCuartoDerecha As AngulosVelocimetro = New AngulosVelocimetro(270, 360)
    Public Shared ReadOnly AngulosSemicircular As AngulosVelocimetro = New AngulosVelocimetro(180, 360)
    ''' <summary>
    ''' The end angle goes past 360 so that it stays above the start, giving a 405 - 135 = 270
    ''' degree range.
    ''' </summary>
    Public Shared ReadOnly AngulosCoche As AngulosVelocimetro = New AngulosVelocimetro(135, 405)
    Public Shared ReadOnly AngulosCircular As AngulosVelocimetro = New AngulosVelocimetro(-240, 60)

    Public Property AnguloInicio As Integer
    Public Property AnguloFin As Integer
End Class
