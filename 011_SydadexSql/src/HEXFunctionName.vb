''' <summary>
''' Hex functions that render a value as fixed-width hexadecimal text in SQL by casting it to binary
''' of Length bytes and converting it with style 2. Subclasses change only Length, so tinyhex,
''' smallhex, Hex and bighex give 2, 4, 8 and 16 characters.
''' </summary>
<System.ComponentModel.Description("Hex")>
Friend Class HexFunctionName
    Inherits CronoFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides Function SqlCode(params As IEnumerable(Of String)) As String
        VerifyArgumentCount(1)
        ' Single throws unless exactly one parameter text was passed.
        Dim bucle = params.Single
        ' For Hex(x) this yields convert(char(8),cast(x as binary(4)),2), two characters per byte.
        Return $"convert(char({Length * 2}),cast({bucle} as binary({Length})),2)"
    End Function

    Public Overridable ReadOnly Property Length As Integer
        Get
            Return 4
        End Get
    End Property

End Class


<System.ComponentModel.Description("tinyhex")>
Friend Class TinyHexFunctionName
    Inherits HexFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides ReadOnly Property Length As Integer
        Get
            Return 1
        End Get
    End Property

End Class

<System.ComponentModel.Description("smallhex")>
Friend Class SmallHexFunctionName
    Inherits HexFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides ReadOnly Property Length As Integer
        Get
            Return 2
        End Get
    End Property

End Class

<System.ComponentModel.Description("bighex")>
Friend Class BigHexFunctionName
    Inherits HexFunctionName

    Public Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub

    Public Overrides ReadOnly Property Length As Integer
        Get
            Return 8
        End Get
    End Property

End Class
