''' <summary>
''' Representa un color que puede estar definido con un nombre como "Red" o "Blue" (que es traducible en .NET por el objeto System.Drawing.Color). 
''' También puede estar definido por su valor RGB (hexadecimal o decimal) como #0088FF, #FF0088FF, 128, 45, 0. En este caso se aconseja
''' que el primer valor sea la transparencia y que al menos cuando sea RGB contenga tres partes y no más.
'''  
''' El diálogo FrmColor al que se llama con MostrarDialogo o en una página web devuelve un string, que son los que se asignan a las secciones
''' de color. Generalmente para convertir ese string en un color (System.Drawing.Color) se usa la función String.ToColor.
''' 
''' Pero claro esto sólo vale para .NET y no para iOS, JavaScript, etc...  que no entienden un color como System.Drawing.Color.
'''   
''' Esta clase está pensada para resolver estos problemas. Con ella se puede tener un color de una manera lógica/portable sin tener que
''' tratarlo con funciones en cada lenguaje o plataforma, y sin sorpresas, ya que convierte el color en un identificador que entienden tanto
''' .NET, como iOS, como JavaScript, etc...
''' </summary>
<Sql.SDL("COLOR", Sydadex.Sql.SerializationModes.NameOnly)>
Public Class NamedColor
    ''' <summary>
    ''' Identifica a un color de tal forma que tanto .Net como cualquier otra plataforma web pueda interpretar el valor y convertirlo a color.
    ''' </summary>
    Public Property Name As String

    Public Sub New()
    End Sub

    Public Sub New(name As String)
        Me.Name = name
    End Sub

    Public Sub New(r As Integer, g As Integer, b As Integer)
        ' Alpha is fixed at 255, so with two hex digits per byte (255, 0, 128) gives "#FFFF0080".
        ' CByte throws OverflowException for values outside 0 to 255.
        Dim bytes As Byte() = {255, CByte(r), CByte(g), CByte(b)}
        Me.Name = "#" & Convert.ToHexString(bytes).ToUpper
    End Sub

    Public Function IsWhite() As Boolean
        ' The comparison ignores case. Name must not be Nothing.
        Return {"#FFF", "#FFFFFF", "#FFFFFFFF", "WHITE"}.Contains(Me.Name.ToUpperInvariant)
    End Function

    Public Function IsTransparent() As Boolean
        ' Only fully transparent white counts; other colours with zero alpha do not.
        Return {"#00FFFFFF", "TRANSPARENT"}.Contains(Me.Name.ToUpperInvariant)
    End Function

    Public Overrides Function Equals(obj As [Object]) As Boolean
        If TypeOf obj Is NamedColor Then
            Dim x As NamedColor = obj
            ' Any two spellings of white, or of transparent, compare equal. Other names must match
            ' exactly, including case.
            Return (Me.IsWhite AndAlso x.IsWhite) OrElse (Me.IsTransparent AndAlso x.IsTransparent) OrElse Me.Name = x.Name
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Función que pasa el color a formato html, es decir, de #AARRGGBB a #RRGGBBAA
    ''' </summary>
    Public Function HtmlColor() As String
        ' Names without "#" or not nine characters long are returned unchanged. For example,
        ' "#80FF0000" becomes "#FF000080".
        If Not Me.Name.StartsWith("#") Then Return Me.Name
        If Me.Name.Length <> 9 Then Return Me.Name
        Return "#" & Me.Name.Right(6) & Me.Name.Substring(1, 2)
    End Function

End Class
