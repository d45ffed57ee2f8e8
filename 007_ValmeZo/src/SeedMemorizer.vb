''' <summary>
''' Clase que permite guardar en memoria un valor siempre que no cambie la seed que lo calculó. P.ej:
''' La función rutFormateada(rut As String) Public As String devuelve el rut formateado con puntos y con guión,
''' pero si la cadena de entrada "rut" terminada con un "-" entonces devuelve la cadena sin el "-". Se necesita guardar
''' en memoria (memorizar) el valor devuelto, si no ha cambiado el parámetro de entrada "rut". Pues bien, mediante el uso
''' de esta clase, se puede crear un objeto para cada rut y mientras el rut no cambie, se puede
''' guardar el último valor generado por la función rutFormateada, sin necesidad de recalcularlo.
''' Para simular una cache de cambian los valores de las partes variables de la función, con esta
''' clase puedes guardar en un diccionario el valor calculado de cada parte variable del algoritmo
''' de forma que no vuelvas a calcular el valor si una llamada posterior usa las mismas seeds.
''' </summary>
Public Class SeedMemorizer(Of T)
    Private Property Hash As String = String.Empty
    Private Property Seed As ISeed
    Public Property Value As T
        Get
            Return _Value
        End Get
        Set(value As T)
            _Value = value
            ' Setting Value records the seed's current hash. The value stays valid until that hash
            ' changes.
            Me.Hash = Me.Seed.Hash
        End Set
    End Property
    Private _Value As T
    Public ReadOnly Property IsValid As Boolean
        Get
            ' Reads the seed's hash on every call, so Seed must not be Nothing.
            Return Me.Seed.Hash = Me.Hash
        End Get
    End Property

    Public Sub New(seed As ISeed)
        ' The seed is kept by reference, so changes made to it later make IsValid false.
        Me.Seed = seed
    End Sub
End Class
